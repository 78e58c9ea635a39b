' Reads rows of the Access table (fldAccessID, fldAccessDescription, fldAccessActive) through
' SqlClient and returns them as the typed dataset clsDsAccess, the typed table clsDtAccess, or a
' single clsDrAccess row. Each overload follows one pattern: it builds a SELECT text, may add a
' WHERE clause from caller parameters whose names also serve as column names, may add an ORDER BY
' from raw text, and then lets a SqlDataAdapter fill a new result on the caller's connection. The
' dataset-returning methods run without a transaction, while the table and row methods attach the
' caller's SqlTransaction to the command. Every method runs inside a modPerformance.TraceObject
' scope that is handed any exception before it leaves. Thread aborts are rethrown unchanged, and
' other errors are wrapped in an ApplicationException that names the table.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbAccess

#Region "Access database access"

#Region "Get Dataset Like"
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsAccess
        ' The trace object lives for the whole call and is disposed on every exit path, including
        ' the rethrows below.
        Using tr = New modPerformance.TraceObject

            Try

                ' Collects one predicate per parameter. The predicates are joined with AND once
                ' the loop ends.
                Dim strWhere As New List(Of String)


                Dim strSelect As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                               "FROM [Access]"

                For Each Param As SqlParameter In aspParams
                    ' The name is used twice: with the '@' it is the placeholder, and without it
                    ' the column name, so a bare name such as "fldAccessID" is refused. This throw
                    ' sits inside the Try, so the caller receives it wrapped by the general catch
                    ' below.
                    If Not Param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                    End If

                    ' TypeOf is False for a Nothing or DBNull value, so those fall to the '='
                    ' branch, as do numeric, Boolean and date values.
                    If TypeOf Param.Value Is String Then
                        ' Trim strips '@' from both ends, so "@fldAccessDescription" yields
                        ' "[fldAccessDescription] LIKE @fldAccessDescription". The name must match
                        ' a column of Access, or the server rejects the query when Fill runs.
                        strWhere.Add("[" & Param.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & Param.ParameterName)
                    Else
                        strWhere.Add("[" & Param.ParameterName.Trim(New Char() {"@"}) & "] = " & Param.ParameterName)
                    End If
                Next

                If strWhere.Count > 0 Then
                    ' Predicates are ANDed, so a row must satisfy all of them. For example,
                    ' @fldAccessDescription="A%" and @fldAccessActive=True give "WHERE
                    ' [fldAccessDescription] LIKE @fldAccessDescription AND [fldAccessActive] =
                    ' @fldAccessActive".
                    strSelect += " WHERE " & Join(strWhere.ToArray(), " AND ")
                End If

                Using cmSelect As New SqlCommand(strSelect, scConnection)
                    ' The timeout is in seconds. A query that runs longer ends in a SqlException,
                    ' which the general catch wraps.
                    cmSelect.CommandTimeout = 60

                    ' The caller's SqlParameter objects are attached as they are, so their values
                    ' reach the server as parameters rather than as SQL text. SqlClient will not
                    ' let one SqlParameter sit in two commands' collections, so callers should
                    ' build fresh parameters for each call instead of reusing them.
                    cmSelect.Parameters.AddRange(aspParams)
                    Using daAccess As New SqlDataAdapter(cmSelect)
                        Dim dsAccess As New clsDsAccess
                        ' Fill opens the connection if it is closed and closes it again
                        ' afterwards, but leaves an already open connection open. Rows land in the
                        ' dataset's table named "Access".
                        daAccess.Fill(dsAccess, "Access")
                        ' Returning from inside the Using blocks disposes the adapter and the
                        ' command but not the dataset, which now belongs to the caller.
                        Return dsAccess
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' Thread aborts are logged and rethrown with their own type instead of being
                ' wrapped like other errors.
                tr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                ' Any other failure, including server errors and the missing '@' check above,
                ' becomes an ApplicationException. Its message carries the original text, and its
                ' InnerException holds the original exception.
                Throw New ApplicationException("clsDbAccess.GetDataSet: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try

        End Using
    End Function

#End Region

#Region "Get DataSet Like Sort"
    ''' <summary>
    ''' Uses the same filter rules as GetDataSetLike, plus an ORDER BY taken from strOrderBy. The
    ''' sort text comes first in the signature because the ParamArray has to be the last parameter.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsAccess
        Using tr = New modPerformance.TraceObject

            Try

                Dim strWhere As New List(Of String)


                Dim strSelect As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                               "FROM [Access]"

                For Each Param As SqlParameter In aspParams
                    If Not Param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                    End If

                    ' As in GetDataSetLike, only String values switch the comparison to LIKE.
                    If TypeOf Param.Value Is String Then
                        strWhere.Add("[" & Param.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & Param.ParameterName)
                    Else
                        strWhere.Add("[" & Param.ParameterName.Trim(New Char() {"@"}) & "] = " & Param.ParameterName)
                    End If
                Next

                If strWhere.Count > 0 Then
                    strSelect += " WHERE " & Join(strWhere.ToArray(), " AND ")
                End If

                ' The sort text is appended as raw SQL after any WHERE clause. It must be a valid
                ' ORDER BY list such as "[fldAccessDescription] DESC".
                strSelect += " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmSelect As New SqlCommand(strSelect, scConnection)
                    cmSelect.CommandTimeout = 60

                    cmSelect.Parameters.AddRange(aspParams)
                    Using daAccess As New SqlDataAdapter(cmSelect)
                        Dim dsAccess As New clsDsAccess
                        ' The rows arrive in the "Access" table in the order the ORDER BY clause
                        ' produced.
                        daAccess.Fill(dsAccess, "Access")
                        Return dsAccess
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataSet: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try

        End Using
    End Function

#End Region

#Region "Get DataSet"
    ''' <summary>
    ''' Fetches the rows whose fldAccessID equals the given id. When none match, the returned
    ''' dataset has no rows in "Access".
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal lngfldAccessID As Long) As clsDsAccess
        Using tr = New modPerformance.TraceObject

            Try
                Dim strSelect As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                               "FROM [Access] WHERE [fldAccessID] = @fldAccessID"

                Using cmSelect As New SqlCommand(strSelect, scConnection)
                    cmSelect.CommandTimeout = 60

                    ' AddWithValue infers the SQL type from the Long argument, so the id is sent
                    ' as bigint.
                    cmSelect.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using daAccess As New SqlDataAdapter(cmSelect)
                        Dim dsAccess As New clsDsAccess
                        daAccess.Fill(dsAccess, "Access")
                        Return dsAccess
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataSet: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try

        End Using
    End Function

#End Region

#Region "Get DataSet Sort"
    ''' <summary>
    ''' Performs the same id lookup as GetDataSet with a caller-chosen ORDER BY. The sort only has
    ''' an effect when more than one row shares the id.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldAccessID As Long) As clsDsAccess
        Using tr = New modPerformance.TraceObject

            Try
                ' SQL Server needs an expression after ORDER BY, so an empty or Nothing strOrderBy
                ' becomes "(SELECT NULL)". That keeps the text valid while imposing no particular
                ' order. Any non-empty text is inserted verbatim.
                Dim strSelect As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                               "FROM [Access] WHERE [fldAccessID] = @fldAccessID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmSelect As New SqlCommand(strSelect, scConnection)
                    cmSelect.CommandTimeout = 60

                    cmSelect.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using daAccess As New SqlDataAdapter(cmSelect)
                        Dim dsAccess As New clsDsAccess
                        daAccess.Fill(dsAccess, "Access")
                        Return dsAccess
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataSet: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try

        End Using
    End Function

#End Region

#Region "Get Single Record"
    ''' <summary>
    ''' Runs the same query as GetDataSet and returns the same kind of dataset; only the prefix of
    ''' its error message differs.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal lngfldAccessID As Long) As clsDsAccess
        Using tr = New modPerformance.TraceObject

            Try
                Dim strSelect As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                               "FROM [Access] WHERE [fldAccessID] = @fldAccessID"

                Using cmSelect As New SqlCommand(strSelect, scConnection)
                    cmSelect.CommandTimeout = 60

                    cmSelect.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                    Using daAccess As New SqlDataAdapter(cmSelect)
                        Dim dsAccess As New clsDsAccess
                        daAccess.Fill(dsAccess, "Access")
                        Return dsAccess
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetRecord: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try

        End Using
    End Function
#End Region

#Region "Get Single Record Multiple Parameters"
    ''' <summary>
    ''' Unlike the Like methods, this overload matches every parameter, strings included, with '=',
    ''' so "Admin" finds only an exact description. An empty ParamArray still leaves no WHERE clause
    ''' and returns the whole table.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsAccess
        Using tr = New modPerformance.TraceObject

            Try
                Dim strSelect As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                           "FROM [Access]"


                Dim strWhere As New List(Of String)

                For Each Param As SqlParameter In aspParams
                    If Not Param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                    End If

                    ' For example, @fldAccessID=5 gives "[fldAccessID] = @fldAccessID", and the
                    ' value 5 travels in the parameter itself.
                    strWhere.Add("[" & Param.ParameterName.Trim(New Char() {"@"}) & "] = " & Param.ParameterName)
                Next

                If strWhere.Count > 0 Then
                    strSelect += " WHERE " & Join(strWhere.ToArray(), " AND ")
                End If


                Using cmSelect As New SqlCommand(strSelect, scConnection)
                    cmSelect.CommandTimeout = 60

                    cmSelect.Parameters.AddRange(aspParams)

                    Using daAccess As New SqlDataAdapter(cmSelect)
                        Dim dsAccess As New clsDsAccess
                        daAccess.Fill(dsAccess, "Access")
                        Return dsAccess
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetRecord: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try

        End Using
    End Function
#End Region

#Region "Get Multiple Record Multiple Parameters LIKE"
    ''' <summary>
    ''' Returns every matching row, not just one, using the same LIKE-for-strings and '=' otherwise
    ''' rule as GetDataSetLike.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsAccess
        Using tr = New modPerformance.TraceObject

            Try
                Dim strSelect As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                           "FROM [Access]"


                Dim strWhere As New List(Of String)

                For Each Param As SqlParameter In aspParams
                    If Not Param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                    End If

                    ' A String value such as "%Read%" matches the pattern anywhere in the column,
                    ' while a Long id still needs an exact match.
                    If TypeOf Param.Value Is String Then
                        strWhere.Add("[" & Param.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & Param.ParameterName)
                    Else
                        strWhere.Add("[" & Param.ParameterName.Trim(New Char() {"@"}) & "] = " & Param.ParameterName)
                    End If
                Next

                If strWhere.Count > 0 Then
                    strSelect += " WHERE " & Join(strWhere.ToArray(), " AND ")
                End If


                Using cmSelect As New SqlCommand(strSelect, scConnection)
                    cmSelect.CommandTimeout = 60

                    cmSelect.Parameters.AddRange(aspParams)

                    Using daAccess As New SqlDataAdapter(cmSelect)
                        Dim dsAccess As New clsDsAccess
                        daAccess.Fill(dsAccess, "Access")
                        Return dsAccess
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetRecord: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try

        End Using
    End Function
#End Region

#Region "Get Data Row"
    ''' <summary>
    ''' Reads the whole table within the caller's transaction and keeps only the first row, or
    ''' Nothing when the table is empty. With no ORDER BY, the server decides which row comes first.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDbAccess.clsDrAccess
        Using tr = New modPerformance.TraceObject

            Dim drAccess As clsDbAccess.clsDrAccess = Nothing
            Try
                Dim strSelect As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                               "FROM [Access]"

                ' When the connection has a pending transaction, SqlClient refuses to run a
                ' command whose Transaction does not match it. Nothing is accepted when no
                ' transaction is open.
                Using cmSelect As New SqlCommand(strSelect, scConnection, stTransaction)
                    cmSelect.CommandTimeout = 60

                    Using daAccess As New SqlDataAdapter(cmSelect)
                        ' The typed table only carries the rows long enough to pick one out; it is
                        ' disposed when the block ends.
                        Using dtAccess As New clsDbAccess.clsDtAccess
                            daAccess.Fill(dtAccess)
                            'check a row was returned
                            If dtAccess.Rows.Count > 0 Then
                                drAccess = dtAccess.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataRow: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try

            ' This line is reached only when no exception was thrown. drAccess stays Nothing
            ' unless a row was found.
            Return drAccess
        End Using
    End Function

#Region "Get Table Multiple Parameters"
    ''' <summary>
    ''' Applies an equality-only filter, like the parameterised GetRecord, evaluated inside the
    ''' transaction. It returns the first matching row or Nothing. If several rows match, the one
    ''' returned is whichever the server sends first.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbAccess.clsDrAccess
        Using tr = New modPerformance.TraceObject

            Dim drAccess As clsDbAccess.clsDrAccess = Nothing
            Try
                Dim strSelect As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                              "FROM [Access]"

                Dim strWhere As New List(Of String)

                For Each Param As SqlParameter In aspParams
                    If Not Param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                    End If

                    ' Strings are compared with '=' here as well, so patterns containing '%' are
                    ' matched literally rather than as wildcards.
                    strWhere.Add("[" & Param.ParameterName.Trim(New Char() {"@"}) & "] = " & Param.ParameterName)
                Next

                If strWhere.Count > 0 Then
                    strSelect += " WHERE " & Join(strWhere.ToArray(), " AND ")
                End If

                Using cmSelect As New SqlCommand(strSelect, scConnection, stTransaction)
                    cmSelect.CommandTimeout = 60

                    cmSelect.Parameters.AddRange(aspParams)
                    Using daAccess As New SqlDataAdapter(cmSelect)
                        Using dtAccess As New clsDbAccess.clsDtAccess
                            daAccess.Fill(dtAccess)
                            'check a row was returned
                            If dtAccess.Rows.Count > 0 Then
                                drAccess = dtAccess.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataRow: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try

            Return drAccess
        End Using
    End Function

#End Region

#Region "Get Table Multiple Parameters LIKE"
    ''' <summary>
    ''' Uses LIKE for String values and '=' otherwise, and returns a single row. A pattern that
    ''' matches several rows still yields only the first one read.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbAccess.clsDrAccess
        Using tr = New modPerformance.TraceObject

            Dim drAccess As clsDbAccess.clsDrAccess = Nothing
            Try
                Dim strSelect As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                              "FROM [Access]"

                Dim strWhere As New List(Of String)

                For Each Param As SqlParameter In aspParams
                    If Not Param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                    End If

                    If TypeOf Param.Value Is String Then
                        strWhere.Add("[" & Param.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & Param.ParameterName)
                    Else
                        strWhere.Add("[" & Param.ParameterName.Trim(New Char() {"@"}) & "] = " & Param.ParameterName)
                    End If
                Next

                If strWhere.Count > 0 Then
                    strSelect += " WHERE " & Join(strWhere.ToArray(), " AND ")
                End If

                Using cmSelect As New SqlCommand(strSelect, scConnection, stTransaction)
                    cmSelect.CommandTimeout = 60

                    cmSelect.Parameters.AddRange(aspParams)
                    Using daAccess As New SqlDataAdapter(cmSelect)
                        Using dtAccess As New clsDbAccess.clsDtAccess
                            daAccess.Fill(dtAccess)
                            'check a row was returned
                            If dtAccess.Rows.Count > 0 Then
                                ' The remaining matches are discarded along with the table.
                                drAccess = dtAccess.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataRow: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try

            Return drAccess
        End Using
    End Function

#End Region

    ''' <summary>
    ''' Performs the id lookup inside the transaction and returns Nothing, rather than throwing,
    ''' when no row has that id.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldAccessID As Long) As clsDbAccess.clsDrAccess
        Using tr = New modPerformance.TraceObject

            Dim drAccess As clsDbAccess.clsDrAccess = Nothing
            Try
                Dim strSelect As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                               "FROM [Access] WHERE [fldAccessID] = @fldAccessID"

                Using cmSelect As New SqlCommand(strSelect, scConnection, stTransaction)
                    cmSelect.CommandTimeout = 60

                    cmSelect.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using daAccess As New SqlDataAdapter(cmSelect)
                        Using dtAccess As New clsDbAccess.clsDtAccess
                            daAccess.Fill(dtAccess)
                            'check a row was returned
                            If dtAccess.Rows.Count > 0 Then
                                drAccess = dtAccess.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataRow: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try

            Return drAccess
        End Using
    End Function
#End Region

#Region "Get Data Table"
    ''' <summary>
    ''' Returns every row of Access as a new typed table, read under the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDbAccess.clsDtAccess
        Using tr = New modPerformance.TraceObject

            Try
                Dim strSelect As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                               "FROM [Access]"

                Using cmSelect As New SqlCommand(strSelect, scConnection, stTransaction)
                    cmSelect.CommandTimeout = 60

                    Using daAccess As New SqlDataAdapter(cmSelect)
                        Dim dtAccess As New clsDbAccess.clsDtAccess
                        ' Fill without a table name fills the given table directly. The table is
                        ' not in a Using block because the caller receives it.
                        daAccess.Fill(dtAccess)
                        Return dtAccess
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataTable: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try

        End Using
    End Function

#Region "Get Data Table Sort"
    ''' <summary>
    ''' Returns the whole table in a caller-chosen order. With no WHERE clause, the ORDER BY follows
    ''' the FROM directly.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDbAccess.clsDtAccess
        Using tr = New modPerformance.TraceObject

            Try
                ' An empty strOrderBy becomes "ORDER BY (SELECT NULL)", so the statement stays
                ' valid and the rows come back in no defined order.
                Dim strSelect As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                               "FROM [Access] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmSelect As New SqlCommand(strSelect, scConnection, stTransaction)
                    cmSelect.CommandTimeout = 60

                    Using daAccess As New SqlDataAdapter(cmSelect)
                        Dim dtAccess As New clsDbAccess.clsDtAccess
                        daAccess.Fill(dtAccess)
                        Return dtAccess
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataTable: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try

        End Using
    End Function
#End Region

#Region "Get Data Table Multiple Parameters"
    ''' <summary>
    ''' Applies an equality filter and returns all matches as a table, rather than only the first
    ''' row as GetDataRow does.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbAccess.clsDtAccess
        Using tr = New modPerformance.TraceObject

            Try
                Dim strSelect As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                               "FROM [Access]"


                Dim strWhere As New List(Of String)

                For Each Param As SqlParameter In aspParams
                    If Not Param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                    End If

                    ' A parameter whose Value is DBNull yields "= @name". This goes through the
                    ' same branch as any other value.
                    strWhere.Add("[" & Param.ParameterName.Trim(New Char() {"@"}) & "] = " & Param.ParameterName)
                Next

                If strWhere.Count > 0 Then
                    strSelect += " WHERE " & Join(strWhere.ToArray(), " AND ")
                End If


                Using cmSelect As New SqlCommand(strSelect, scConnection, stTransaction)
                    cmSelect.CommandTimeout = 60

                    cmSelect.Parameters.AddRange(aspParams)

                    Using daAccess As New SqlDataAdapter(cmSelect)
                        Dim dtAccess As New clsDbAccess.clsDtAccess
                        daAccess.Fill(dtAccess)
                        Return dtAccess
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataTable: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try

        End Using
    End Function
#End Region

#Region "Get Data Table Multiple Parameters Sort"
    ''' <summary>
    ''' Combines the equality filter with ORDER BY. The order clause is appended after the WHERE
    ''' clause, which the SQL grammar requires.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbAccess.clsDtAccess
        Using tr = New modPerformance.TraceObject

            Try
                Dim strSelect As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                               "FROM [Access]"


                Dim strWhere As New List(Of String)

                For Each Param As SqlParameter In aspParams
                    If Not Param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                    End If

                    strWhere.Add("[" & Param.ParameterName.Trim(New Char() {"@"}) & "] = " & Param.ParameterName)
                Next

                If strWhere.Count > 0 Then
                    strSelect += " WHERE " & Join(strWhere.ToArray(), " AND ")
                End If

                ' For example, strOrderBy "[fldAccessDescription] DESC" with @fldAccessActive=True
                ' yields "... WHERE [fldAccessActive] = @fldAccessActive ORDER BY
                ' [fldAccessDescription] DESC".
                strSelect += " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmSelect As New SqlCommand(strSelect, scConnection, stTransaction)
                    cmSelect.CommandTimeout = 60

                    cmSelect.Parameters.AddRange(aspParams)

                    Using daAccess As New SqlDataAdapter(cmSelect)
                        Dim dtAccess As New clsDbAccess.clsDtAccess
                        daAccess.Fill(dtAccess)
                        Return dtAccess
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                tr.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                ' Errors from an invalid sort text surface here as a server error wrapped in the
                ' ApplicationException.
                Throw New ApplicationException("clsDbAccess.GetDataTable: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try

        End Using
    End Function
#End Region


#End Region

#End Region

End Class
