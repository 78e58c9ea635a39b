Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosSpecialProducts

    ''' <summary>
    ''' Reads the single row whose SpecialProductID matches, on the caller's connection and optional
    ''' transaction. The result is a new clsDsPosSpecialProducts on each call. An ID with no row
    ''' gives an empty table, not an error.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidSpecialProductID As Guid) As clsDsPosSpecialProducts
        Using trace As New modPerformance.TraceObject
            Try
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts] WHERE [SpecialProductID] = @SpecialProductID"
                ' When stTransaction is not Nothing, it must belong to scConnection, or SqlClient
                ' rejects the command when it runs.
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    ' Sixty seconds, double the SqlCommand default of thirty.
                    scmCommand.CommandTimeout = 60
                    ' A Guid value makes AddWithValue type the parameter as uniqueidentifier,
                    ' which matches the key column without conversion.
                    scmCommand.Parameters.AddWithValue("@SpecialProductID", guidSpecialProductID)

                    Using scaAdapter As New SqlDataAdapter(scmCommand)
                        ' Fill dataset
                        Dim dsDataSet As New clsDsPosSpecialProducts
                        ' If scConnection is closed, Fill opens it and closes it again afterwards.
                        ' If it is already open, it is left open, so the caller keeps ownership of
                        ' its state.
                        scaAdapter.Fill(dsDataSet, "PosSpecialProducts")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' ThreadAbortException is rethrown unchanged so the abort is not reported as a
                ' data error. The runtime raises it again at the end of the Catch in any case.
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' The original exception is kept as InnerException, so callers can still reach the
                ' SqlException details.
                Throw New ApplicationException("clsDbPosSpecialProducts.GetRecord: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Reads rows matching every supplied parameter exactly, joined with AND, on the caller's
    ''' connection and optional transaction.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSpecialProducts
        Using trace As New modPerformance.TraceObject
            Try
                Dim lstConditions As New List(Of String)
                Dim strSql As String
                Dim param As SqlParameter

                ' Initialise SQL string
                strSql = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"

                ' Build WHERE conditions
                ' Note: _
                ' For string fields, a "[column] = @parameter" condition will not catch values longer than the field length. For these use a "[column] LIKE @parameter" condition.
                ' For text fields and the use of the + wildcard, similar applies.
                ' For other field types use a "[column] = @parameter" condition.
                For Each param In aspParams
                    ' The parameter name without its "@" is also used as the column name, so a
                    ' name without the prefix could not form both parts.
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)

                    ' Trim removes "@" from both ends of the name. For example,
                    ' "@SpecialProductQuantity" gives "[SpecialProductQuantity] =
                    ' @SpecialProductQuantity". Each parameter name must therefore equal a column
                    ' name of the table. A DBNull value gives "= @p", which matches no row under
                    ' the default ANSI_NULLS setting.
                    lstConditions.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                Next

                ' Add optional WHERE conditions
                If lstConditions.Count > 0 Then strSql &= " WHERE " & Join(lstConditions.ToArray, " AND ")

                ' With an empty aspParams no WHERE clause was added, so every row of the table is
                ' read.
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' AddRange attaches the caller's own SqlParameter objects to this command. An
                    ' SqlParameter already held by another command's collection is rejected, so
                    ' pass new objects on each call.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using scaAdapter As New SqlDataAdapter(scmCommand)
                        ' Fill dataset
                        Dim dsDataSet As New clsDsPosSpecialProducts
                        scaAdapter.Fill(dsDataSet, "PosSpecialProducts")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetRecord: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same as the exact-match GetRecord, except that String values are compared with LIKE. The
    ''' caller supplies any % or _ wildcards in the value itself.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSpecialProducts
        Using trace As New modPerformance.TraceObject
            Try
                Dim lstConditions As New List(Of String)
                Dim strSql As String
                Dim param As SqlParameter

                ' Initialise SQL string
                strSql = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"

                ' Build WHERE conditions
                ' Note: _
                ' For string fields, a "[column] = @parameter" condition will not catch values longer than the field length. For these use a "[column] LIKE @parameter" condition.
                ' For text fields and the use of the + wildcard, similar applies.
                ' For other field types use a "[column] = @parameter" condition.
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)

                    ' Only a String value takes LIKE. Guid, numeric, Nothing and DBNull values
                    ' take "=". For example, "@SpecialProductProductCode" set to "AB%" matches
                    ' every code starting with AB. A value without wildcards matches like
                    ' equality.
                    If TypeOf (param.Value) Is String Then
                        lstConditions.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                    Else
                        lstConditions.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next

                ' Add optional WHERE conditions
                If lstConditions.Count > 0 Then strSql &= " WHERE " & Join(lstConditions.ToArray, " AND ")

                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)

                    Using scaAdapter As New SqlDataAdapter(scmCommand)
                        ' Fill dataset
                        Dim dsDataSet As New clsDsPosSpecialProducts
                        scaAdapter.Fill(dsDataSet, "PosSpecialProducts")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetRecord: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads every row of the table into dsDataSet on a connection opened and closed here. It must
    ''' not be used where the read has to see uncommitted work of a caller's transaction.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        Using trace As New modPerformance.TraceObject
            Try
                Dim strSql As String

                strSql = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"

                ' The connection is disposed by Using even when Open or Fill throws, so no
                ' connection is left open on failure.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scmCommand As New SqlCommand(strSql, scConnection)
                        scmCommand.CommandTimeout = 60

                        Using scaAdapter As New SqlDataAdapter(scmCommand)
                            ' Rows are appended to the table named "PosSpecialProducts", which is
                            ' created if absent. If that table has a primary key, incoming rows
                            ' with an existing key update the row in place. Without a key,
                            ' repeated calls add duplicates.
                            scaAdapter.Fill(dsDataSet, "PosSpecialProducts")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.Fill: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads every row sorted by strOrderBy on its own connection. strOrderBy is appended after
    ''' ORDER BY as given. The pattern admits only
    ''' word characters, whitespace, brackets, commas and dots. For example,
    ''' "[SpecialProductQuantity] DESC, SpecialProductProductCode" passes, while quotes, semicolons,
    ''' dashes and parentheses cause a throw before any connection is opened.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        Using trace As New modPerformance.TraceObject
            Try
                Dim strSql As String

                ' Only allow column names, brackets, commas and sort directions in the ORDER BY clause
                If strOrderBy IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)

                ' Initialise SQL string
                strSql = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scmCommand As New SqlCommand(strSql, scConnection)
                        scmCommand.CommandTimeout = 60

                        Using scaAdapter As New SqlDataAdapter(scmCommand)
                            scaAdapter.Fill(dsDataSet, "PosSpecialProducts")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.Fill: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads rows matching every parameter exactly, on its own connection. The rules for parameter
    ''' names are the same as for GetRecord with parameters.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using trace As New modPerformance.TraceObject
            Try
                Dim lstConditions As New List(Of String)
                Dim strSql As String
                Dim param As SqlParameter

                ' Initialise SQL string
                strSql = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"

                ' Build WHERE conditions
                ' Note: _
                ' For string fields, a "[column] = @parameter" condition will not catch values longer than the field length. For these use a "[column] LIKE @parameter" condition.
                ' For text fields and the use of the + wildcard, similar applies.
                ' For other field types use a "[column] = @parameter" condition.
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)

                    ' The column name comes from the parameter name. For example,
                    ' "@SpecialProductSpecialID" filters [SpecialProductSpecialID].
                    lstConditions.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                Next

                ' Add optional WHERE conditions
                If lstConditions.Count > 0 Then strSql &= " WHERE " & Join(lstConditions.ToArray, " AND ")

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scmCommand As New SqlCommand(strSql, scConnection)
                        scmCommand.CommandTimeout = 60
                        ' The parameter objects stay attached to this command's collection, so
                        ' pass new ones on each call.
                        scmCommand.Parameters.AddRange(aspParams)

                        Using scaAdapter As New SqlDataAdapter(scmCommand)
                            scaAdapter.Fill(dsDataSet, "PosSpecialProducts")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.Fill: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Exact-match filter plus sort, on its own connection. The ORDER BY text is checked only after
    ''' the WHERE clause is built, but still before the connection opens. Nothing runs if the check
    ''' fails.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Using trace As New modPerformance.TraceObject
            Try
                Dim lstConditions As New List(Of String)
                Dim strSql As String
                Dim param As SqlParameter

                ' Initialise SQL string
                strSql = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"

                ' Build WHERE conditions
                ' Note: _
                ' For string fields, a "[column] = @parameter" condition will not catch values longer than the field length. For these use a "[column] LIKE @parameter" condition.
                ' For text fields and the use of the + wildcard, similar applies.
                ' For other field types use a "[column] = @parameter" condition.
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)

                    ' Conditions are joined with AND. Two conditions give "WHERE [A] = @A AND [B]
                    ' = @B".
                    lstConditions.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                Next

                ' Add optional WHERE conditions
                If lstConditions.Count > 0 Then strSql &= " WHERE " & Join(lstConditions.ToArray, " AND ")

                ' Only allow column names, brackets, commas and sort directions in the ORDER BY clause
                If strOrderBy IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)

                ' Add ORDER BY clause
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scmCommand As New SqlCommand(strSql, scConnection)
                        scmCommand.CommandTimeout = 60
                        scmCommand.Parameters.AddRange(aspParams)

                        Using scaAdapter As New SqlDataAdapter(scmCommand)
                            scaAdapter.Fill(dsDataSet, "PosSpecialProducts")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.Fill: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Filter on its own connection where String values use LIKE and other values use "=".
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using trace As New modPerformance.TraceObject
            Try
                Dim lstConditions As New List(Of String)
                Dim strSql As String
                Dim param As SqlParameter

                ' Initialise SQL string
                strSql = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"

                ' Build WHERE conditions
                ' Note: _
                ' For string fields, a "[column] = @parameter" condition will not catch values longer than the field length. For these use a "[column] LIKE @parameter" condition.
                ' For text fields and the use of the + wildcard, similar applies.
                ' For other field types use a "[column] = @parameter" condition.
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)

                    ' Only the runtime type of Value decides the operator; the parameter's
                    ' SqlDbType plays no part. A string value with no wildcards therefore still
                    ' uses LIKE.
                    If TypeOf (param.Value) Is String Then
                        lstConditions.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                    Else
                        lstConditions.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next

                ' Add optional WHERE conditions
                If lstConditions.Count > 0 Then strSql &= " WHERE " & Join(lstConditions.ToArray, " AND ")

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scmCommand As New SqlCommand(strSql, scConnection)
                        scmCommand.CommandTimeout = 60
                        scmCommand.Parameters.AddRange(aspParams)

                        Using scaAdapter As New SqlDataAdapter(scmCommand)
                            scaAdapter.Fill(dsDataSet, "PosSpecialProducts")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.Fill: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' LIKE filter plus validated sort, on its own connection.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Using trace As New modPerformance.TraceObject
            Try
                Dim lstConditions As New List(Of String)
                Dim strSql As String
                Dim param As SqlParameter

                ' Initialise SQL string
                strSql = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"

                ' Build WHERE conditions
                ' Note: _
                ' For string fields, a "[column] = @parameter" condition will not catch values longer than the field length. For these use a "[column] LIKE @parameter" condition.
                ' For text fields and the use of the + wildcard, similar applies.
                ' For other field types use a "[column] = @parameter" condition.
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)

                    ' A String value uses LIKE, so the caller's % and _ act as wildcards. Any
                    ' other value, including DBNull, uses "=".
                    If TypeOf (param.Value) Is String Then
                        lstConditions.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                    Else
                        lstConditions.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next

                ' Add optional WHERE conditions
                If lstConditions.Count > 0 Then strSql &= " WHERE " & Join(lstConditions.ToArray, " AND ")

                ' Only allow column names, brackets, commas and sort directions in the ORDER BY clause
                If strOrderBy IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)

                ' Add ORDER BY clause
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scmCommand As New SqlCommand(strSql, scConnection)
                        scmCommand.CommandTimeout = 60
                        scmCommand.Parameters.AddRange(aspParams)

                        Using scaAdapter As New SqlDataAdapter(scmCommand)
                            scaAdapter.Fill(dsDataSet, "PosSpecialProducts")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.Fill: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads the row for one SpecialProductID into the caller's DataSet on its own connection. A
    ''' missing ID adds no rows.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal guidSpecialProductID As Guid)
        Using trace As New modPerformance.TraceObject
            Try
                Dim strSql As String

                strSql = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts] WHERE [SpecialProductID] = @SpecialProductID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scmCommand As New SqlCommand(strSql, scConnection)
                        scmCommand.CommandTimeout = 60
                        ' The value is sent as a uniqueidentifier parameter and is never
                        ' concatenated into the SQL text.
                        scmCommand.Parameters.AddWithValue("@SpecialProductID", guidSpecialProductID)

                        Using scaAdapter As New SqlDataAdapter(scmCommand)
                            scaAdapter.Fill(dsDataSet, "PosSpecialProducts")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.Fill: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same as the Fill by ID with a sort applied. The ORDER BY text passes the same character
    ''' check as the other sorting methods.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal guidSpecialProductID As Guid)
        Using trace As New modPerformance.TraceObject
            Try
                Dim strSql As String

                ' Only allow column names, brackets, commas and sort directions in the ORDER BY clause
                If strOrderBy IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)

                ' Initialise SQL string
                strSql = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts] WHERE [SpecialProductID] = @SpecialProductID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scmCommand As New SqlCommand(strSql, scConnection)
                        scmCommand.CommandTimeout = 60
                        scmCommand.Parameters.AddWithValue("@SpecialProductID", guidSpecialProductID)

                        Using scaAdapter As New SqlDataAdapter(scmCommand)
                            scaAdapter.Fill(dsDataSet, "PosSpecialProducts")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.Fill: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads all rows on the caller's connection. No transaction is set on the command, so this
    ''' cannot run while scConnection has a pending local transaction. Use GetRecord with the
    ''' transaction instead.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
        Using trace As New modPerformance.TraceObject
            Try
                Dim strSql As String

                strSql = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"

                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 60

                    Using scaAdapter As New SqlDataAdapter(scmCommand)
                        ' A closed scConnection is opened by Fill and closed again. An open one
                        ' stays open for the caller.
                        scaAdapter.Fill(dsDataSet, "PosSpecialProducts")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.Fill: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Sorted load of all rows on the caller's connection, outside any transaction.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
        Using trace As New modPerformance.TraceObject
            Try
                Dim strSql As String

                ' Only allow column names, brackets, commas and sort directions in the ORDER BY clause
                If strOrderBy IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)

                ' Initialise SQL string
                strSql = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' The ORDER BY check above has already run, so an invalid sort never reaches the
                ' caller's connection.
                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 60

                    Using scaAdapter As New SqlDataAdapter(scmCommand)
                        scaAdapter.Fill(dsDataSet, "PosSpecialProducts")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.Fill: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Exact-match filter on the caller's connection, without a transaction.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using trace As New modPerformance.TraceObject
            Try
                Dim lstConditions As New List(Of String)
                Dim strSql As String
                Dim param As SqlParameter

                ' Initialise SQL string
                strSql = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"

                ' Build WHERE conditions
                ' Note: _
                ' For string fields, a "[column] = @parameter" condition will not catch values longer than the field length. For these use a "[column] LIKE @parameter" condition.
                ' For text fields and the use of the + wildcard, similar applies.
                ' For other field types use a "[column] = @parameter" condition.
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)

                    lstConditions.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                Next

                ' Add optional WHERE conditions
                If lstConditions.Count > 0 Then strSql &= " WHERE " & Join(lstConditions.ToArray, " AND ")

                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 60
                    ' The same SqlParameter objects cannot be reused in another call while they
                    ' remain in this collection.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using scaAdapter As New SqlDataAdapter(scmCommand)
                        scaAdapter.Fill(dsDataSet, "PosSpecialProducts")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.Fill: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Exact-match filter plus validated sort on the caller's connection, without a transaction.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using trace As New modPerformance.TraceObject
            Try
                Dim lstConditions As New List(Of String)
                Dim strSql As String
                Dim param As SqlParameter

                ' Initialise SQL string
                strSql = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"

                ' Build WHERE conditions
                ' Note: _
                ' For string fields, a "[column] = @parameter" condition will not catch values longer than the field length. For these use a "[column] LIKE @parameter" condition.
                ' For text fields and the use of the + wildcard, similar applies.
                ' For other field types use a "[column] = @parameter" condition.
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)

                    ' For example, "@SpecialProductID" gives "[SpecialProductID] =
                    ' @SpecialProductID". Several parameters narrow the result with AND.
                    lstConditions.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                Next

                ' Add optional WHERE conditions
                If lstConditions.Count > 0 Then strSql &= " WHERE " & Join(lstConditions.ToArray, " AND ")

                ' Only allow column names, brackets, commas and sort directions in the ORDER BY clause
                If strOrderBy IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)

                ' Add ORDER BY clause
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.CommandTimeout = 60
                    ' The parameter names in the WHERE text and in this collection come from the
                    ' same objects, so they always correspond.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using scaAdapter As New SqlDataAdapter(scmCommand)
                        scaAdapter.Fill(dsDataSet, "PosSpecialProducts")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.Fill: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
