' Reads rows of the Operator table into datasets in two ways. The GetDataSet and GetRecord
' families build and return a new clsDsOperator over a connection and transaction the caller
' supplies. The Fill family loads a DataSet the caller supplies, over a connection opened for that
' call from g_strConnectionString. Every method starts from the same eleven-column SELECT, so a
' column change means editing each copy. In the ParamArray overloads, each SqlParameter becomes a
' WHERE condition on the column named after it, and the conditions are joined with AND; the Like
' variants compare string values with LIKE, and the Sort variants append an ORDER BY. Errors
' raised inside each Try are traced and rethrown as an ApplicationException that keeps the
' original as its inner exception, except thread aborts, which pass through unchanged.
Partial Public NotInheritable Class clsDbOperator

#Region "Static Functions"

    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsOperator
        ' The TraceObject spans the whole body, so both Catch blocks can report to it before it is
        ' disposed on the way out.
        Using clsTrace = New modPerformance.TraceObject()

            Try
                Dim strSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim alsFilter As New List(Of String)
                strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

                ' Column names come from parameter names, so a parameter named "@fldOperatorName"
                ' filters [fldOperatorName]. A name that matches no column of Operator is rejected
                ' by the server, and that error comes back wrapped like any other.
                For Each spParam In aspParams
                    ' This check runs before any command exists, so a bad name stops the call
                    ' without touching the database. Because it is thrown inside the Try, the
                    ' caller receives it wrapped by the general Catch below, with this text after
                    ' the method prefix.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim strips '@' from the column part only, and the untouched name remains
                    ' the placeholder, so "@fldOperatorCode" becomes "[fldOperatorCode] =
                    ' @fldOperatorCode".
                    alsFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next spParam

                ' Two parameters give "WHERE [a] = @a AND [b] = @b". An empty ParamArray leaves
                ' the count at zero, so the SELECT stays unfiltered.
                If alsFilter.Count > 0 Then strSql &= " WHERE " & Join(alsFilter.ToArray(), " AND ")

                ' The sort text is appended as written, after the WHERE clause, because T-SQL
                ' requires that order. It must be a valid ORDER BY list such as
                ' "[fldOperatorName]".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' The command joins the caller's transaction. When the connection has a pending
                ' local transaction, SqlClient requires that same transaction on the command, so
                ' pass Nothing only when none is open.
                Using scmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    ' Sixty seconds replaces the SqlCommand default of 30. A query that runs
                    ' longer raises a SqlException, which surfaces wrapped in an
                    ' ApplicationException.
                    scmCommand.CommandTimeout = 60
                    ' The caller's SqlParameter objects are attached directly. ADO.NET lets a
                    ' parameter belong to only one collection at a time, so build new parameters
                    ' for each call rather than reusing them.
                    scmCommand.Parameters.AddRange(aspParams)

                    ' SqlDataAdapter.Fill opens a closed connection and closes it again afterward,
                    ' but leaves an already open one open, so the caller keeps control of the
                    ' connection's lifetime.
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        ' A fresh typed dataset is made on each call; when nothing matches, its
                        ' Operator table is simply empty, not Nothing.
                        Dim dsDataSet As New clsDsOperator
                        sdaAdapter.Fill(dsDataSet, "Operator")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' Aborts are caught first because VB takes the first matching Catch. They are
                ' rethrown with a bare Throw, so they keep their type instead of being wrapped
                ' below.
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ' Every other failure, including the parameter-name check above, ends here. The
                ' inner exception keeps the original SqlException or ApplicationException for
                ' callers that need its details.
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetDataSet: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Filters like GetDataSetSort but uses LIKE for string values, and has no ORDER BY, so rows
    ''' arrive in whatever order the server returns them.
    ''' </summary>
    Friend Shared Function GetDataSetLike(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsOperator
        Using clsTrace = New modPerformance.TraceObject()

            Try
                Dim strSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim alsFilter As New List(Of String)
                strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The choice depends on the runtime type of Value. A String value "Jo%" gives
                    ' "[fldOperatorName] LIKE @fldOperatorName" and matches names starting with
                    ' Jo, while an Int16 or Boolean value gives "=". Wildcards are not added here,
                    ' so a string without wildcard characters must match the whole column value. A
                    ' DBNull value is not a String and gets "=", which under SQL Server's default
                    ' ANSI_NULLS setting matches no rows.
                    If TypeOf spParam.Value Is String Then alsFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName) Else alsFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next spParam

                ' Mixed parameters combine freely, e.g. "[fldOperatorName] LIKE @fldOperatorName
                ' AND [fldOperatorActive] = @fldOperatorActive".
                If alsFilter.Count > 0 Then strSql &= " WHERE " & Join(alsFilter.ToArray(), " AND ")

                Using scmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' The same parameter objects that produced the filter text supply the values,
                    ' so names and placeholders always line up.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        Dim dsDataSet As New clsDsOperator
                        ' The adapter names the filled table "Operator", which is the table name
                        ' the typed dataset is filled under here.
                        sdaAdapter.Fill(dsDataSet, "Operator")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' As in the other methods, the abort is traced, then propagated as the same
                ' exception.
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetDataSet: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsOperator
        Using clsTrace = New modPerformance.TraceObject()

            Try
                Dim strSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim alsFilter As New List(Of String)
                strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' String values get LIKE and all others get "=", as in GetDataSetLike.
                    If TypeOf spParam.Value Is String Then alsFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName) Else alsFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next spParam

                If alsFilter.Count > 0 Then strSql &= " WHERE " & Join(alsFilter.ToArray(), " AND ")

                ' An empty or Nothing sort string gives "ORDER BY (SELECT NULL)", a constant
                ' expression T-SQL accepts, so the clause stays valid but imposes no order.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' Parameters must be new for this call, since each can sit in only one
                    ' command's collection.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        Dim dsDataSet As New clsDsOperator
                        sdaAdapter.Fill(dsDataSet, "Operator")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetDataSet: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Looks up rows by code through one fixed placeholder, so no filter text is built and no
    ''' parameter-name check applies.
    ''' </summary>
    Friend Shared Function GetDataSet(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, shtfldOperatorCode As Int16) As clsDsOperator
        Using clsTrace = New modPerformance.TraceObject()

            Try
                Dim strSql As String
                strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator] WHERE [fldOperatorCode] = @fldOperatorCode"
                Using scmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Int16 argument, which maps to
                    ' smallint.
                    scmCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        Dim dsDataSet As New clsDsOperator
                        sdaAdapter.Fill(dsDataSet, "Operator")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetDataSet: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Runs the same statement as GetDataSet(Int16); only the method name in its error message
    ''' differs. The dataset holds every row with that code, so a caller reading one record should
    ''' check the row count.
    ''' </summary>
    Friend Shared Function GetRecord(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, shtfldOperatorCode As Int16) As clsDsOperator
        Using clsTrace = New modPerformance.TraceObject()

            Try
                Dim strSql As String
                strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator] WHERE [fldOperatorCode] = @fldOperatorCode"
                Using scmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' The code is bound as a value rather than placed in the SQL text.
                    scmCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        Dim dsDataSet As New clsDsOperator
                        sdaAdapter.Fill(dsDataSet, "Operator")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetRecord: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Equality filter with no sort, on the caller's connection, like GetDataSetSort without the
    ''' ORDER BY. Rows are returned in server order.
    ''' </summary>
    Friend Shared Function GetRecord(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsOperator
        Using clsTrace = New modPerformance.TraceObject()

            Try
                Dim strSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim alsFilter As New List(Of String)
                strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Every parameter, whatever its type, becomes an "=" test here.
                    alsFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next spParam

                If alsFilter.Count > 0 Then strSql &= " WHERE " & Join(alsFilter.ToArray(), " AND ")

                Using scmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' Attaching the parameters after the text is built is fine, because SqlClient
                    ' binds them by name when the command executes.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        Dim dsDataSet As New clsDsOperator
                        sdaAdapter.Fill(dsDataSet, "Operator")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetRecord: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Same as GetDataSetLike. Only the prefix of the error message differs.
    ''' </summary>
    Friend Shared Function GetRecordLike(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsOperator
        Using clsTrace = New modPerformance.TraceObject()

            Try
                Dim strSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim alsFilter As New List(Of String)
                strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' A String value gets LIKE with any wildcards the caller put in it; other
                    ' values get "=".
                    If TypeOf spParam.Value Is String Then alsFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName) Else alsFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next spParam

                If alsFilter.Count > 0 Then strSql &= " WHERE " & Join(alsFilter.ToArray(), " AND ")

                Using scmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        Dim dsDataSet As New clsDsOperator
                        sdaAdapter.Fill(dsDataSet, "Operator")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetRecord: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Loads the whole table into the given DataSet on a private connection opened and disposed
    ''' within this call, so the query runs outside any transaction the caller holds.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet)
        Using clsTrace = New modPerformance.TraceObject()

            Try
                Dim strSql As String
                strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"
                ' g_strConnectionString is read at call time, and a new connection object is built
                ' from it on every call.
                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scnConnection.Open()

                    Using scmCommand As New SqlClient.SqlCommand(strSql, scnConnection)
                        scmCommand.CommandTimeout = 60

                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                            ' Rows go into the table named "Operator", which the adapter creates
                            ' if the DataSet lacks it. Existing rows are kept: a second load adds
                            ' to them, unless a primary key on that table makes Fill update
                            ' matching rows instead of duplicating them.
                            sdaAdapter.Fill(dsDataSet, "Operator")
                        End Using
                    End Using
                    ' This closes the connection explicitly; disposal at End Using also closes it,
                    ' so the connection is released even when Fill throws.
                    scnConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.Fill: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Loads the whole table in the given order. With no WHERE clause, the ORDER BY follows FROM
    ''' directly.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String)
        Using clsTrace = New modPerformance.TraceObject()

            Try
                Dim strSql As String
                ' An empty sort string falls back to "(SELECT NULL)" here too, so the statement is
                ' always complete.
                strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scnConnection.Open()

                    Using scmCommand As New SqlClient.SqlCommand(strSql, scnConnection)
                        scmCommand.CommandTimeout = 60

                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                            ' As in Fill, rows are added to any already in the Operator table.
                            sdaAdapter.Fill(dsDataSet, "Operator")
                        End Using
                    End Using
                    scnConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.Fill: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Equality-filtered load into the caller's DataSet on a private connection, with the same
    ''' name-to-column rule as the ParamArray queries above.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, ParamArray aspParams() As SqlClient.SqlParameter)
        Using clsTrace = New modPerformance.TraceObject()

            Try
                Dim strSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim alsFilter As New List(Of String)
                strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Each parameter adds one "=" condition named after its column.
                    alsFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next spParam

                If alsFilter.Count > 0 Then strSql &= " WHERE " & Join(alsFilter.ToArray(), " AND ")

                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scnConnection.Open()

                    Using scmCommand As New SqlClient.SqlCommand(strSql, scnConnection)
                        scmCommand.CommandTimeout = 60
                        ' The private connection cannot share the caller's transaction, so only
                        ' committed state as seen by this new session is read.
                        scmCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                            sdaAdapter.Fill(dsDataSet, "Operator")
                        End Using
                    End Using
                    scnConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.Fill: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams() As SqlClient.SqlParameter)
        Using clsTrace = New modPerformance.TraceObject()

            Try
                Dim strSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim alsFilter As New List(Of String)
                strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    alsFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next spParam

                If alsFilter.Count > 0 Then strSql &= " WHERE " & Join(alsFilter.ToArray(), " AND ")

                ' The ORDER BY is added after the WHERE clause, with the same "(SELECT NULL)"
                ' fallback.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scnConnection.Open()

                    Using scmCommand As New SqlClient.SqlCommand(strSql, scnConnection)
                        scmCommand.CommandTimeout = 60
                        ' Fresh parameter objects are required on each call, as for the query
                        ' methods.
                        scmCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                            sdaAdapter.Fill(dsDataSet, "Operator")
                        End Using
                    End Using
                    scnConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.Fill: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' LIKE-for-strings filter, loaded into the caller's DataSet without sorting.
    ''' </summary>
    Friend Shared Sub FillLike(dsDataSet As DataSet, ParamArray aspParams() As SqlClient.SqlParameter)
        Using clsTrace = New modPerformance.TraceObject()

            Try
                Dim strSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim alsFilter As New List(Of String)
                strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The runtime type of Value picks LIKE or "=", exactly as in GetDataSetLike.
                    If TypeOf spParam.Value Is String Then alsFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName) Else alsFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next spParam

                If alsFilter.Count > 0 Then strSql &= " WHERE " & Join(alsFilter.ToArray(), " AND ")

                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scnConnection.Open()

                    Using scmCommand As New SqlClient.SqlCommand(strSql, scnConnection)
                        scmCommand.CommandTimeout = 60
                        ' The parameters supply both the filter values and the LIKE patterns.
                        scmCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                            sdaAdapter.Fill(dsDataSet, "Operator")
                        End Using
                    End Using
                    scnConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.Fill: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' The most general variant: LIKE for string values, "=" for the rest, ordered by strOrderBy,
    ''' all on a private connection.
    ''' </summary>
    Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams() As SqlClient.SqlParameter)
        Using clsTrace = New modPerformance.TraceObject()

            Try
                Dim strSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim alsFilter As New List(Of String)
                strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' A pattern such as "%Smith" matches names ending in Smith; a non-string value
                    ' compares with "=".
                    If TypeOf spParam.Value Is String Then alsFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName) Else alsFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next spParam

                If alsFilter.Count > 0 Then strSql &= " WHERE " & Join(alsFilter.ToArray(), " AND ")

                ' The sort text follows the WHERE clause; an empty string gives unordered rows.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scnConnection.Open()

                    Using scmCommand As New SqlClient.SqlCommand(strSql, scnConnection)
                        scmCommand.CommandTimeout = 60
                        scmCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                            ' Rows are added to the caller's Operator table, alongside any rows it
                            ' already holds.
                            sdaAdapter.Fill(dsDataSet, "Operator")
                        End Using
                    End Using
                    scnConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ' The error is traced, then wrapped with the "clsDbOperator.Fill" prefix, as in
                ' the other Fill overloads.
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.Fill: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region
End Class
