' Loads rows of the CONFIG table (key, value and description columns) into the "CONFIG" table of a
' caller's DataSet, through a family of shared overloads that differ only in how the SELECT is
' filtered, sorted and connected. Filters are either one fixed key parameter or a WHERE clause
' built from the names of caller-supplied SqlParameters, with the Like variants switching string
' values to LIKE. Overloads without a connection open their own from g_strConnectionString and
' close it again. The others run on the caller's connection, optionally inside the caller's
' transaction. Every overload hands caught exceptions to a TraceObject before rethrowing them,
' wrapping all but thread aborts in an ApplicationException.
Option Strict Off
Option Explicit On

Imports GalneVan.modGlobals
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbCONFIG

#Region "Named(SQL Select command) Fill and FillLike methods"


    ''' <summary>
    ''' Opens its own connection and filters by any number of parameters, matching string values
    ''' with LIKE and all other values with equality. With no parameters there is no WHERE clause,
    ''' so every CONFIG row is loaded.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams As SqlParameter())

        Using tobjTraceObject As New TraceObject()

            Try
                Dim sbSQL As String
                Dim aspParam As SqlParameter
                Dim lstConditions As New Generic.List(Of String)

                ' The column list is fixed, so the DataTable filled below gets these three columns
                ' whatever filter is applied.
                sbSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"

                ' Each parameter name, minus its '@', is used as the column name, so a name must
                ' match a CONFIG column or the server rejects the query.
                For Each aspParam In aspParams
                    ' This exception is thrown inside the Try, so the general Catch below traces
                    ' it and rethrows it wrapped, with this message as the inner exception.
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If

                    ' A String value gets LIKE, so wildcards in it take effect. For example,
                    ' "@fldConfigKey" with value "Mail%" gives "[fldConfigKey] LIKE @fldConfigKey"
                    ' and matches keys starting with Mail. A value of Nothing or DBNull is not a
                    ' String and gets "=".
                    If TypeOf aspParam.Value Is String Then
                        ' Trim removes '@' from both ends of the name, so "@fldConfigKey" becomes
                        ' the column "fldConfigKey".
                        lstConditions.Add("[" & aspParam.ParameterName.Trim(CType("@", Char)) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lstConditions.Add("[" & aspParam.ParameterName.Trim(CType("@", Char)) & "] = " & aspParam.ParameterName)
                    End If
                Next

                ' Conditions are joined with AND, so two parameters give " WHERE [a] LIKE @a AND
                ' [b] = @b". Every condition must hold for a row to be returned.
                If lstConditions.Count > 0 Then
                    sbSQL &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                End If

                ' This connection belongs to this call alone and is closed and disposed before the
                ' method returns, even when Fill fails.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scmdCommand As New SqlCommand(sbSQL, scConnection)
                        ' The timeout is in seconds, so a query running longer than 5 seconds
                        ' fails with a timeout that ends up wrapped by the Catch below.
                        scmdCommand.CommandTimeout = 5
                        ' The same SqlParameter objects become members of this command's
                        ' collection. ADO.NET refuses to add a parameter that already belongs to
                        ' another collection, so callers need fresh parameter objects for each
                        ' call.
                        scmdCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                            ' Rows are added to the "CONFIG" table of the DataSet, which is
                            ' created on first use. On a table that already has rows, matching
                            ' rows are refreshed only if it has a primary key; otherwise repeated
                            ' calls append duplicates.
                            sdaAdapter.Fill(dsDataSet, "CONFIG")
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch e As Threading.ThreadAbortException
                ' A thread abort is traced and rethrown unchanged rather than wrapped, so it keeps
                ' its own type as it propagates.
                tobjTraceObject.Exception(e)
                Throw

            Catch e As Exception
                ' Every other failure, from SQL errors to the '@' check above, is traced and then
                ' wrapped. The original exception survives as InnerException and its message is
                ' appended to this text.
                tobjTraceObject.Exception(e)
                Throw New ApplicationException("clsDbCONFIG.Fill: Error retrieving data from table ""CONFIG"": " & e.Message, e)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Same filtering as the FillLike overload above on its own connection, with an ORDER BY added
    ''' after the WHERE clause.
    ''' </summary>
    Friend Shared Sub FillLikeSort(
        ByVal dsDataSet As DataSet, _
        ByVal strOrderBy As String, ByVal ParamArray aspParams As SqlParameter())

        Using tobjTraceObject As New TraceObject()

            Try
                Dim sbSQL As String
                Dim aspParam As SqlParameter
                Dim lstConditions As New Generic.List(Of String)

                sbSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If

                    If TypeOf aspParam.Value Is String Then
                        lstConditions.Add("[" & aspParam.ParameterName.Trim(CType("@", Char)) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lstConditions.Add("[" & aspParam.ParameterName.Trim(CType("@", Char)) & "] = " & aspParam.ParameterName)
                    End If
                Next

                If lstConditions.Count > 0 Then
                    sbSQL &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                End If

                ' strOrderBy is appended as written and must be valid ORDER BY text such as
                ' "[fldConfigKey] DESC". An empty string leaves a bare ORDER BY, which the server
                ' rejects, and that error surfaces as the wrapped ApplicationException.
                sbSQL &= " ORDER BY " & strOrderBy


                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scmdCommand As New SqlCommand(sbSQL, scConnection)
                        scmdCommand.CommandTimeout = 5
                        scmdCommand.Parameters.AddRange(aspParams)

                        Using sdafAdapter As New SqlDataAdapter(scmdCommand)
                            sdafAdapter.Fill(dsDataSet, "CONFIG")
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch e As Threading.ThreadAbortException
                tobjTraceObject.Exception(e)
                Throw

            Catch e As Exception
                tobjTraceObject.Exception(e)
                Throw New ApplicationException("clsDbCONFIG.Fill: Error retrieving data from table ""CONFIG"": " & e.Message, e)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Loads rows whose key equals strfldConfigKey exactly, on a connection opened and closed here.
    ''' A key with no match leaves the DataSet table with no added rows but still with its schema.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal strfldConfigKey As String)

        Using tobjTraceObject As New TraceObject()

            Try
                Dim strSQL As String

                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"


                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scmdCommand As New SqlCommand(strSQL, scConnection)
                        scmdCommand.CommandTimeout = 5
                        ' AddWithValue infers the SQL type from the .NET value, so a String is
                        ' sent as nvarchar. A key of Nothing sets no value, and the server then
                        ' reports the parameter as not supplied.
                        scmdCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                        Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                            sdaAdapter.Fill(dsDataSet, "CONFIG")
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch e As Threading.ThreadAbortException
                tobjTraceObject.Exception(e)
                Throw

            Catch e As Exception
                tobjTraceObject.Exception(e)
                Throw New ApplicationException("clsDbCONFIG.Fill: Error retrieving data from table ""CONFIG"": " & e.Message, e)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Exact-key lookup as in the Fill above, with the rows ordered by strOrderBy.
    ''' </summary>
    Friend Shared Sub FillSort(
        ByVal dsDataSet As DataSet, _
        ByVal strOrderBy As String, _
        ByVal strfldConfigKey As String)

        Using tobjTraceObject As New TraceObject()

            Try
                Dim strSQL As String

                ' ORDER BY follows the WHERE clause, as SQL requires, so strOrderBy has to be a
                ' complete ordering expression with no trailing clauses.
                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey ORDER BY " & strOrderBy


                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scmdCommand As New SqlCommand(strSQL, scConnection)
                        scmdCommand.CommandTimeout = 5
                        scmdCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                        Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                            sdaAdapter.Fill(dsDataSet, "CONFIG")
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch e As Threading.ThreadAbortException
                tobjTraceObject.Exception(e)
                Throw

            Catch e As Exception
                tobjTraceObject.Exception(e)
                Throw New ApplicationException("clsDbCONFIG.Fill: Error retrieving data from table ""CONFIG"": " & e.Message, e)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Loads every CONFIG row using a connection the caller owns; it is neither opened, closed nor
    ''' disposed here.
    ''' </summary>
    Friend Shared Sub Fill(
        ByVal dsDataSet As DataSet, _
        ByVal scConnection As SqlConnection)

        Using tobjTraceObject As New TraceObject()

            Try
                Dim strSQL As String

                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"


                ' SqlDataAdapter.Fill opens a closed connection and closes it again afterwards,
                ' but leaves an already open one open, so the caller's connection ends in the
                ' state it started in.
                Using scmdCommand As New SqlCommand(strSQL, scConnection)
                    scmdCommand.CommandTimeout = 5

                    Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                        ' If the caller's connection has a pending local transaction, this command
                        ' has none assigned and ADO.NET refuses to run it; the transaction
                        ' overloads further down cover that case.
                        sdaAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using

            Catch e As Threading.ThreadAbortException
                tobjTraceObject.Exception(e)
                Throw

            Catch e As Exception
                tobjTraceObject.Exception(e)
                Throw New ApplicationException("clsDbCONFIG.Fill: Error retrieving data from table ""CONFIG"": " & e.Message, e)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Loads every CONFIG row on the caller's connection, ordered by the raw strOrderBy text.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)

        Using tobjTraceObject As New TraceObject()

            Try
                Dim strSQL As String

                ' With no filter, ORDER BY comes straight after the table name.
                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG] ORDER BY " & strOrderBy


                Using scmdCommand As New SqlCommand(strSQL, scConnection)
                    scmdCommand.CommandTimeout = 5

                    Using sdafAdapter As New SqlDataAdapter(scmdCommand)
                        sdafAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using

            Catch e As Threading.ThreadAbortException
                tobjTraceObject.Exception(e)
                Throw

            Catch e As Exception
                tobjTraceObject.Exception(e)
                Throw New ApplicationException("clsDbCONFIG.Fill: Error retrieving data from table ""CONFIG"": " & e.Message, e)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Filters by parameters on the caller's connection, but unlike the Like variants it always
    ''' uses equality, even for string values.
    ''' </summary>
    Friend Shared Sub Fill(
        ByVal dsDataSet As DataSet, _
        ByVal scConnection As SqlConnection, _
        ByVal ParamArray aspParams As SqlParameter())

        Using tobjTraceObject As New TraceObject()

            Try
                Dim sbSQL As String
                Dim aspParam As SqlParameter
                Dim lstConditions As New Generic.List(Of String)

                sbSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If

                    ' Strings get "=" here as well, so "@fldConfigKey" set to "Mail%" matches only
                    ' a key that is literally "Mail%". A DBNull value gives "= @x", which under
                    ' standard SQL null comparison matches no rows.
                    lstConditions.Add("[" & aspParam.ParameterName.Trim(CType("@", Char)) & "] = " & aspParam.ParameterName)
                Next

                If lstConditions.Count > 0 Then
                    sbSQL &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                End If

                Using scmdCommand As New SqlCommand(sbSQL, scConnection)
                    scmdCommand.CommandTimeout = 5
                    ' Adding the caller's parameter objects ties them to this command's
                    ' collection, so they cannot be passed to another call.
                    scmdCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                        sdaAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using

            Catch e As Threading.ThreadAbortException
                tobjTraceObject.Exception(e)
                Throw

            Catch e As Exception
                tobjTraceObject.Exception(e)
                Throw New ApplicationException("clsDbCONFIG.Fill: Error retrieving data from table ""CONFIG"": " & e.Message, e)

            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Equality-filtered and sorted load on the caller's connection, combining the Fill and
    ''' FillSort overloads above it.
    ''' </summary>
    Friend Shared Sub FillSort(
        ByVal dsDataSet As DataSet, _
        ByVal strOrderBy As String, _
        ByVal scConnection As SqlConnection, _
        ByVal ParamArray aspParams As SqlParameter())

        Using tobjTraceObject As New TraceObject()

            Try
                Dim sbSQL As String
                Dim aspParam As SqlParameter
                Dim lstConditions As New Generic.List(Of String)

                sbSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If

                    lstConditions.Add("[" & aspParam.ParameterName.Trim(CType("@", Char)) & "] = " & aspParam.ParameterName)
                Next

                If lstConditions.Count > 0 Then
                    sbSQL &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                End If

                ' The ORDER BY is appended after any WHERE clause. With no parameters the query is
                ' the full table sorted.
                sbSQL &= " ORDER BY " & strOrderBy

                Using scmdCommand As New SqlCommand(sbSQL, scConnection)
                    scmdCommand.CommandTimeout = 5
                    scmdCommand.Parameters.AddRange(aspParams)

                    Using sdafAdapter As New SqlDataAdapter(scmdCommand)
                        sdafAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using


            Catch e As Threading.ThreadAbortException
                tobjTraceObject.Exception(e)
                Throw

            Catch e As Exception
                tobjTraceObject.Exception(e)
                Throw New ApplicationException("clsDbCONFIG.Fill: Error retrieving data from table ""CONFIG"": " & e.Message, e)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' LIKE-for-strings filtering as in the first FillLike, but on the caller's connection, which
    ''' keeps its open or closed state.
    ''' </summary>
    Friend Shared Sub FillLike(
        ByVal dsDataSet As DataSet, _
        ByVal scConnection As SqlConnection, _
        ByVal ParamArray aspParams As SqlParameter())

        Using tobjTraceObject As New TraceObject()

            Try
                Dim sbSQL As String
                Dim aspParam As SqlParameter
                Dim lstConditions As New Generic.List(Of String)


                sbSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If

                    ' Only the runtime type of each value picks the operator, so a number passed
                    ' as a String gets LIKE, and the comparison is then left to the server's type
                    ' conversion.
                    If TypeOf aspParam.Value Is String Then
                        lstConditions.Add("[" & aspParam.ParameterName.Trim(CType("@", Char)) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lstConditions.Add("[" & aspParam.ParameterName.Trim(CType("@", Char)) & "] = " & aspParam.ParameterName)
                    End If
                Next

                If lstConditions.Count > 0 Then
                    sbSQL &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                End If

                Using scmdCommand As New SqlCommand(sbSQL, scConnection)
                    scmdCommand.CommandTimeout = 5
                    scmdCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                        sdaAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using

            Catch e As Threading.ThreadAbortException
                tobjTraceObject.Exception(e)
                Throw

            Catch e As Exception
                tobjTraceObject.Exception(e)
                Throw New ApplicationException("clsDbCONFIG.Fill: Error retrieving data from table ""CONFIG"": " & e.Message, e)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' LIKE-for-strings filtering plus ordering, run on the caller's connection.
    ''' </summary>
    Friend Shared Sub FillLikeSort(
        ByVal dsDataSet As DataSet, _
        ByVal strOrderBy As String, _
        ByVal scConnection As SqlConnection, _
        ByVal ParamArray aspParams As SqlParameter())

        Using tobjTraceObject As New TraceObject()

            Try
                Dim sbSQL As String
                Dim aspParam As SqlParameter
                Dim lstConditions As New Generic.List(Of String)


                sbSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If

                    If TypeOf aspParam.Value Is String Then
                        lstConditions.Add("[" & aspParam.ParameterName.Trim(CType("@", Char)) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lstConditions.Add("[" & aspParam.ParameterName.Trim(CType("@", Char)) & "] = " & aspParam.ParameterName)
                    End If
                Next

                If lstConditions.Count > 0 Then
                    sbSQL &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                End If

                ' Appended after the WHERE clause built from the parameters, so ordering applies
                ' to the filtered rows only.
                sbSQL &= " ORDER BY " & strOrderBy

                Using scmdCommand As New SqlCommand(sbSQL, scConnection)
                    scmdCommand.CommandTimeout = 5
                    scmdCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                        sdaAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using

            Catch e As Threading.ThreadAbortException
                tobjTraceObject.Exception(e)
                Throw

            Catch e As Exception
                tobjTraceObject.Exception(e)
                Throw New ApplicationException("clsDbCONFIG.Fill: Error retrieving data from table ""CONFIG"": " & e.Message, e)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Exact-key lookup run on the caller's connection instead of a new one.
    ''' </summary>
    Friend Shared Sub Fill(
        ByVal dsDataSet As DataSet, _
        ByVal scConnection As SqlConnection, _
        ByVal strfldConfigKey As String)

        Using tobjTraceObject As New TraceObject()

            Try
                Dim strSQL As String

                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"

                Using scmdCommand As New SqlCommand(strSQL, scConnection)
                    scmdCommand.CommandTimeout = 5
                    ' The key is always passed as a parameter, so quotes or wildcards in it are
                    ' matched literally by "=".
                    scmdCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                    Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                        sdaAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using

            Catch e As Threading.ThreadAbortException
                tobjTraceObject.Exception(e)
                Throw

            Catch e As Exception
                tobjTraceObject.Exception(e)
                Throw New ApplicationException("clsDbCONFIG.Fill: Error retrieving data from table ""CONFIG"": " & e.Message, e)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Exact-key lookup, sorted, on the caller's connection.
    ''' </summary>
    Friend Shared Sub FillSort(
        ByVal dsDataSet As DataSet, _
        ByVal strOrderBy As String, _
        ByVal scConnection As SqlConnection, _
        ByVal strfldConfigKey As String)

        Using tobjTraceObject As New TraceObject()

            Try
                Dim strSQL As String

                ' The key condition is fixed, so strOrderBy is the only part of this query the
                ' caller shapes as text.
                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey ORDER BY " & strOrderBy


                Using scmdCommand As New SqlCommand(strSQL, scConnection)
                    scmdCommand.CommandTimeout = 5
                    scmdCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                    Using sdafAdapter As New SqlDataAdapter(scmdCommand)
                        sdafAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using

            Catch e As Threading.ThreadAbortException
                tobjTraceObject.Exception(e)
                Throw

            Catch e As Exception
                tobjTraceObject.Exception(e)
                Throw New ApplicationException("clsDbCONFIG.Fill: Error retrieving data from table ""CONFIG"": " & e.Message, e)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Loads every CONFIG row inside the caller's transaction, on the connection that transaction
    ''' belongs to.
    ''' </summary>
    Friend Shared Sub Fill(
        ByVal dsDataSet As DataSet, _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction)

        Using tobjTraceObject As New TraceObject()

            Try
                Dim strSQL As String

                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"

                ' Passing the transaction enlists the command in it. On a connection with a
                ' pending local transaction ADO.NET refuses to run a command without one, and this
                ' read also sees that transaction's own uncommitted changes.
                Using scmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmdCommand.CommandTimeout = 5

                    Using sdafAdapter As New SqlDataAdapter(scmdCommand)
                        sdafAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using

            Catch e As Threading.ThreadAbortException
                tobjTraceObject.Exception(e)
                Throw

            Catch e As Exception
                tobjTraceObject.Exception(e)
                Throw New ApplicationException("clsDbCONFIG.Fill: Error retrieving data from table ""CONFIG"": " & e.Message, e)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Full-table load inside the caller's transaction, sorted by strOrderBy.
    ''' </summary>
    Friend Shared Sub FillSort(
        ByVal dsDataSet As DataSet, _
        ByVal strOrderBy As String, _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction)

        Using tobjTraceObject As New TraceObject()

            Try
                Dim strSQL As String

                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG] ORDER BY " & strOrderBy

                ' The transaction must belong to scConnection; a transaction from another
                ' connection makes the command fail when it runs.
                Using scmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmdCommand.CommandTimeout = 5

                    Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                        sdaAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using

            Catch e As Threading.ThreadAbortException
                tobjTraceObject.Exception(e)
                Throw

            Catch e As Exception
                tobjTraceObject.Exception(e)
                Throw New ApplicationException("clsDbCONFIG.Fill: Error retrieving data from table ""CONFIG"": " & e.Message, e)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Equality-filtered load inside the caller's transaction. Commit or rollback stays with the
    ''' caller, since this method only reads.
    ''' </summary>
    Friend Shared Sub Fill(
        ByVal dsDataSet As DataSet, _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal ParamArray aspParams As SqlParameter())

        Using tobjTraceObject As New TraceObject()

            Try
                Dim sbSQL As String
                Dim aspParam As SqlParameter
                Dim lstConditions As New Generic.List(Of String)

                sbSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If

                    ' Equality is used for every value, as in the other non-Like parameter
                    ' overloads, so no LIKE matching happens in the transaction overloads.
                    lstConditions.Add("[" & aspParam.ParameterName.Trim(CType("@", Char)) & "] = " & aspParam.ParameterName)
                Next

                If lstConditions.Count > 0 Then
                    sbSQL &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                End If

                ' Both the connection and the transaction come from the caller, who must keep them
                ' open until this method returns.
                Using scmdCommand As New SqlCommand(sbSQL, scConnection, stTransaction)
                    scmdCommand.CommandTimeout = 5
                    scmdCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                        sdaAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using

            Catch e As Threading.ThreadAbortException
                tobjTraceObject.Exception(e)
                Throw

            Catch e As Exception
                tobjTraceObject.Exception(e)
                Throw New ApplicationException("clsDbCONFIG.Fill: Error retrieving data from table ""CONFIG"": " & e.Message, e)

            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Equality-filtered, sorted load inside the caller's transaction, combining every option of
    ''' this family except LIKE matching.
    ''' </summary>
    Friend Shared Sub FillSort(
        ByVal dsDataSet As DataSet, _
        ByVal strOrderBy As String, _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal ParamArray aspParams As SqlParameter())

        Using tobjTraceObject As New TraceObject()

            Try
                Dim sbSQL As String
                Dim aspParam As SqlParameter
                Dim lstConditions As New Generic.List(Of String)

                sbSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If

                    lstConditions.Add("[" & aspParam.ParameterName.Trim(CType("@", Char)) & "] = " & aspParam.ParameterName)
                Next

                If lstConditions.Count > 0 Then
                    sbSQL &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                End If

                ' Appended last, after any WHERE clause, so an empty strOrderBy makes the query
                ' invalid whatever the parameters are.
                sbSQL &= " ORDER BY " & strOrderBy

                Using scmdCommand As New SqlCommand(sbSQL, scConnection, stTransaction)
                    scmdCommand.CommandTimeout = 5
                    scmdCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                        ' Failures here are wrapped and rethrown but leave the caller's
                        ' transaction untouched; rolling back, if needed, is up to the caller.
                        sdaAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using

            Catch e As Threading.ThreadAbortException
                tobjTraceObject.Exception(e)
                Throw

            Catch e As Exception
                tobjTraceObject.Exception(e)
                Throw New ApplicationException("clsDbCONFIG.Fill: Error retrieving data from table ""CONFIG"": " & e.Message, e)

            End Try

        End Using
    End Sub


#End Region


End Class
