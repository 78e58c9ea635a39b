' Loads rows of the PosSpecials table (SpecialID, SpecialName, SpecialTotal, SpecialEnabled) into
' a caller-supplied DataSet. It does this through shared overloads that differ in three ways: how
' the query is filtered, whether it is ordered, and where the connection comes from. Overloads
' without a connection argument open their own SqlConnection from
' modGlobals.g_strConnectionString; the others run on the caller's connection, and on its
' SqlTransaction where one is given. Filters are either a single SpecialID or a ParamArray of
' SqlParameters, whose names minus the '@' become columns in an AND-joined WHERE clause; the Like
' variants turn String-valued parameters into LIKE tests. Each overload runs inside a
' modPerformance.TraceObject scope, passes failures to it, and rethrows everything except thread
' aborts as ApplicationException with the original as inner exception.
Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices

Partial Public NotInheritable Class clsDbPosSpecials

#Region "Fill Functions (Selective)"

#Region "Fill Functions (Indirect)"

#Region "Fill Functions (Subs)"

#Region "Fill Functions (Definitions)"

    Friend Shared Sub FillLike(dsDataSet As DataSet, ParamArray aspParams As SqlParameter())
        ' objTrace is disposed when the method leaves, whether it returns normally or by
        ' exception, and only after the catch blocks have handed it the error.
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                For Each spParam In aspParams
                    ' This check runs before any connection is opened, so a misnamed parameter
                    ' fails without a database round trip. The ApplicationException thrown here is
                    ' caught by the general catch below, so the caller receives it wrapped in the
                    ' "Error retrieving data" message, with this text after the colon.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Only a String value selects LIKE; any other type, including DBNull.Value,
                    ' takes the = branch. Under SQL Server's default ANSI_NULLS setting, = against
                    ' NULL matches no rows.
                    If TypeOf spParam.Value Is String Then
                        ' Trim removes '@' from both ends of the name, so what remains must be a
                        ' real PosSpecials column. The column name is placed into the SQL text
                        ' inside brackets, while the value itself travels only as a parameter.
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Example: @SpecialEnabled with the Boolean value True gives
                        ' "[SpecialEnabled] = @SpecialEnabled".
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    ' Example: @SpecialName="A%" followed by @SpecialEnabled=True gives "... FROM
                    ' [PosSpecials] WHERE [SpecialName] LIKE @SpecialName AND [SpecialEnabled] =
                    ' @SpecialEnabled"; the terms keep the order of aspParams.
                    strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                ' This overload owns its connection: it is created from the global connection
                ' string, opened here, and disposed by Using even when Fill throws.
                Using scConn As New SqlConnection(modGlobals.g_strConnectionString)
                    scConn.Open()
                    Using scCommand As New SqlCommand(strSQL, scConn)
                        ' Sixty seconds, double SqlCommand's 30-second default. A slower query
                        ' surfaces as a SqlException, which the catch below wraps.
                        scCommand.CommandTimeout = 60
                        ' The same SqlParameter objects that the WHERE text names are attached
                        ' here, so each @name placeholder finds its value. A SqlParameter can
                        ' belong to only one parameter collection at a time, so each call needs
                        ' freshly built parameters.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ' Rows go into the DataSet table named "PosSpecials", which is created
                            ' with the selected columns if absent. Repeated calls add to the same
                            ' table; if that table has a primary key, incoming rows with a
                            ' matching key update the existing rows instead of being added.
                            sdaAdapter.Fill(dsDataSet, "PosSpecials")
                        End Using
                    End Using
                    scConn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' A thread abort is reported and then rethrown unchanged with Throw, so it keeps
                ' its type and stack instead of being wrapped like other errors.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Every other failure becomes an ApplicationException whose inner exception is the
                ' original: connection errors, SQL errors, timeouts and the '@' check above. All
                ' overloads here share this message prefix.
                Throw New ApplicationException("clsDbPosSpecials.Fill: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same filtering as FillLike, plus strOrderBy, which is appended unchanged after " ORDER BY ".
    ''' It must be valid clause text such as "[SpecialName] DESC".
    ''' </summary>
    Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams As SqlParameter())
        ' Same clause building as the connection-owning FillLike; only the ORDER BY step below is
        ' added.
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' String values produce LIKE terms and all other values produce = terms,
                    ' exactly as in FillLike.
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                ' ORDER BY needs an expression, so a null or empty strOrderBy falls back to
                ' (SELECT NULL). That constant keeps the clause valid without imposing any row
                ' order. The ORDER BY is appended after the WHERE clause, the position T-SQL
                ' requires.
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scConn As New SqlConnection(modGlobals.g_strConnectionString)
                    scConn.Open()
                    Using scCommand As New SqlCommand(strSQL, scConn)
                        scCommand.CommandTimeout = 60
                        ' Parameters are attached after the full text is built. SQL Server binds
                        ' them by name, so their order in aspParams only decides the order of the
                        ' WHERE terms.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "PosSpecials")
                        End Using
                    End Using
                    scConn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Fill: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fetches the row or rows whose SpecialID equals guidSpecialID, on a connection of its own. If
    ''' nothing matches, no rows are added to the DataSet.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, guidSpecialID As Guid)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials] WHERE [SpecialID] = @SpecialID"
                Using scConn As New SqlConnection(modGlobals.g_strConnectionString)
                    scConn.Open()
                    Using scCommand As New SqlCommand(strSQL, scConn)
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Guid, so @SpecialID is sent as
                        ' uniqueidentifier and is compared without string conversion.
                        scCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "PosSpecials")
                        End Using
                    End Using
                    scConn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Fill: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same ID lookup as the Guid overload of Fill, plus ordering. The ordering only has an effect
    ''' when more than one row carries that ID.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, guidSpecialID As Guid)
        Using objTrace As New modPerformance.TraceObject()
            Try
                ' strOrderBy is not checked here, so an unknown column only shows up when SQL
                ' Server rejects the statement, and the caller then receives it as an
                ' ApplicationException.
                Dim strSQL As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials] WHERE [SpecialID] = @SpecialID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scConn As New SqlConnection(modGlobals.g_strConnectionString)
                    scConn.Open()
                    Using scCommand As New SqlCommand(strSQL, scConn)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "PosSpecials")
                        End Using
                    End Using
                    scConn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Fill: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Reads every row on the caller's connection, with no Open or Close here. SqlDataAdapter.Fill
    ''' opens a closed connection for the call and closes it again, and it leaves an already open
    ''' connection open, so the caller keeps control of its state.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                ' If scConnection has a pending local transaction, SqlClient refuses to run a
                ' command that has no transaction set; the SqlTransaction overloads cover that
                ' case.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "PosSpecials")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Fill: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' All rows on the caller's connection, sorted by strOrderBy.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection)
        Using objTrace As New modPerformance.TraceObject()
            Try
                ' When strOrderBy is empty the rows arrive in no defined order, because (SELECT
                ' NULL) sorts nothing. Callers who need a stable order must pass one.
                Dim strSQL As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "PosSpecials")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Fill: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Exact-match filter on the caller's connection. Unlike FillLike, every parameter becomes an
    ''' equality test, so the String value "A%" matches only the literal text A%, not names starting
    ''' with A.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' There is no type check in this overload. Example: "@SpecialTotal" maps to
                    ' "[SpecialTotal] = @SpecialTotal" whatever its value type.
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' scConnection's open or closed state is left to SqlDataAdapter.Fill, as in
                    ' the unfiltered connection overload.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "PosSpecials")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Fill: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Equality filter plus ordering on the caller's connection. The WHERE terms are built first
    ''' and ORDER BY is appended after them.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                ' Example: with no parameters and strOrderBy "[SpecialName]", the text is "...
                ' FROM [PosSpecials] ORDER BY [SpecialName]".
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "PosSpecials")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Fill: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same LIKE/= term building as the connection-owning FillLike, but run on scConnection without
    ''' opening or closing it here.
    ''' </summary>
    Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' A Guid value for @SpecialID takes the = branch. This lets an exact ID be
                    ' combined with a String name pattern in one call.
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The parameters become owned by this command's collection, so they cannot be
                    ' reused in another command.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "PosSpecials")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Fill: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines the LIKE/= filter with ordering on the caller's connection.
    ''' </summary>
    Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                ' Example: @SpecialName="B%" with strOrderBy "[SpecialTotal] DESC" gives "...
                ' WHERE [SpecialName] LIKE @SpecialName ORDER BY [SpecialTotal] DESC".
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "PosSpecials")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Fill: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' ID lookup on the caller's connection; no transaction is set, so scConnection must not have a
    ''' pending local transaction.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, guidSpecialID As Guid)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials] WHERE [SpecialID] = @SpecialID"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' Sent as uniqueidentifier, inferred from the Guid type.
                    scCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "PosSpecials")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Fill: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' ID lookup with ordering on the caller's connection. An empty strOrderBy gives ORDER BY
    ''' (SELECT NULL).
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, guidSpecialID As Guid)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials] WHERE [SpecialID] = @SpecialID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "PosSpecials")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Fill: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Reads every row inside the caller's transaction. Binding the command to stTransaction lets
    ''' it run while a local transaction is pending on scConnection, and it sees that transaction's
    ''' uncommitted changes.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                ' stTransaction must belong to scConnection and still be active; otherwise
                ' SqlClient rejects the command when it executes, and the caller receives that as
                ' an ApplicationException.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "PosSpecials")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Fill: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Every row inside the caller's transaction, with the same empty-order fallback as the other
    ''' Sort overloads.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using objTrace As New modPerformance.TraceObject()
            Try
                ' Only the ORDER BY text varies; nothing else in this statement depends on input.
                Dim strSQL As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "PosSpecials")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Fill: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Equality filter inside the caller's transaction. The '@' check runs before the command is
    ''' created, so a misnamed parameter leaves the transaction untouched.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Each parameter becomes an equality term, with no LIKE branch.
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The parameters are attached to the transactional command; committing or
                    ' rolling back remains the caller's job, since this method only reads.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "PosSpecials")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.Fill: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Equality filter and ordering inside the caller's transaction; this combines the clause steps
    ''' of the other equality overloads.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                ' The order follows the WHERE terms. Example: @SpecialEnabled=True with
                ' "[SpecialName]" gives "... WHERE [SpecialEnabled] = @SpecialEnabled ORDER BY
                ' [SpecialName]".
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "PosSpecials")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' As in every overload, the original exception stays available through
                ' InnerException.
                Throw New ApplicationException("clsDbPosSpecials.Fill: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#End Region

#End Region

#End Region

End Class
