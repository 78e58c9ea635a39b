Imports Valtatia.DatabaseUpgrade
Imports Valtatia.Logging
Imports System.Security.Cryptography
Imports System.Data.OleDb

Partial Public NotInheritable Class clsDbPosSaleNotesTemplates

    ' Because this is an auto-generated partial class, it should not contain a constructor, member variables, nor properties.

#Region " Interface Methods - Fill "

#Region " Overloads To Fill Entire Table "
    ''' <summary>
    ''' Unlike the other overloads, this one opens its own connection from g_strConnectionString, so
    ''' it cannot take part in a caller's transaction. Only rows with the given ID are returned,
    ''' sorted by strOrderBy.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal intSaleNotesTemplateID As Integer)

        ' The Using block disposes the trace object on every exit path, including the exceptions
        ' rethrown below.
        Using perft As New TraceObject()

            ' Retrieve all rows and columns from the PosSaleNotesTemplates table.
            ' Load into the PosSaleNotesTemplates table of dsDataSet dataset.
            Try
                Dim strSQLText As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)     ' Must quote the column name.

                Using scConn As New SqlClient.SqlConnection(g_strConnectionString)
                    ' The connection is closed and disposed when the Using block ends, even if the
                    ' query throws.
                    scConn.Open()
                    Using scCmd As New SqlClient.SqlCommand(strSQLText, scConn)
                        ' Sixty seconds, twice the SqlCommand default of thirty, before the query
                        ' is abandoned with a timeout error.
                        scCmd.CommandTimeout = 60
                        ' The ID is bound as a parameter, and AddWithValue infers an int type from
                        ' the Integer argument. Only the sort text is spliced into the SQL.
                        scCmd.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                            sdaAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")
                        End Using
                    End Using
                    scConn.Close()
                End Using

            Catch thex As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown unchanged rather than wrapped, so it keeps
                ' propagating. The runtime would raise it again at the end of this catch anyway.
                perft.Exception(thex)
                ' Ignore: it's just a report being closed.
                Throw
            Catch ex As Exception
                perft.Exception(ex)
                ' Every other error is rethrown as ApplicationException with the original as
                ' InnerException, so callers see one exception type for any database failure.
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Fill: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ' Fill an entire table when given only a connection.
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection)

        ' Loads every row with no filter or sort, using the caller's connection.
        Using perft As New TraceObject()

            ' Retrieve all rows and columns from the PosSaleNotesTemplates table.
            ' Load into the PosSaleNotesTemplates table of dsDataSet dataset.
            Try
                Dim strSQLText As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"     ' Must quote the column name.

                ' SqlDataAdapter.Fill opens the connection if it is closed and closes it again
                ' afterwards, so the caller may pass it open or closed. An open connection is left
                ' open, and the caller keeps ownership of it.
                Using scCmd As New SqlClient.SqlCommand(strSQLText, scConnection)
                    scCmd.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        ' Rows are added to the "PosSaleNotesTemplates" table of the dataset,
                        ' which is created if missing. Earlier rows are kept, so repeated calls
                        ' append. If the table has a primary key, rows with the same key are
                        ' refreshed instead.
                        sdaAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")
                    End Using
                End Using

            Catch thex As Threading.ThreadAbortException
                perft.Exception(thex)
                ' Ignore: it's just a report being closed.
                Throw
            Catch ex As Exception
                perft.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Fill: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ' Fill an entire table when given only a connection.
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection)

        ' Loads every row in the order given by strOrderBy, using the caller's connection.
        Using perft As New TraceObject()

            ' Retrieve all rows and columns from the PosSaleNotesTemplates table.
            ' Load into the PosSaleNotesTemplates table of dsDataSet dataset.
            Try
                ' strOrderBy is appended as given, so it must be a complete ORDER BY list of this
                ' table's columns, e.g. "[SaleNotesTemplateText] DESC".
                Dim strSQLText As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)     ' Must quote the column name.

                Using scCmd As New SqlClient.SqlCommand(strSQLText, scConnection)
                    scCmd.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        sdaAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")
                    End Using
                End Using

            Catch thex As Threading.ThreadAbortException
                perft.Exception(thex)
                ' Ignore: it's just a report being closed.
                Throw
            Catch ex As Exception
                perft.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Fill: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try

        End Using

    End Sub
#End Region

#Region " AND Filtered Fill "
    ' Fill table using all parameters, all of which must exist in the WHERE clause. Combined with " AND ".
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        ' Each parameter becomes an equality test on the column of the same name. The parameters
        ' must have distinct names, since each one is added to the command.
        Using perft As New TraceObject()

            ' Retrieve all rows and columns from the PosSaleNotesTemplates table.
            ' Load into the PosSaleNotesTemplates table of dsDataSet dataset.
            Try

                Dim astrWhereClause As New List(Of String)
                Dim strSQLText As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"     ' Must quote the column name.

                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' This check runs inside the Try, so its ApplicationException is caught below
                    ' and rethrown wrapped in the general retrieval error message.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    ' The column name comes from the parameter name: "@SaleNotesTemplateText"
                    ' becomes "[SaleNotesTemplateText] = @SaleNotesTemplateText". Trim also drops
                    ' any trailing "@". The name is not checked against the table, so an unknown
                    ' column fails only when SQL Server runs the query.
                    astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)   ' Note that a space is appended to the first clause.
                Next

                ' With no parameters the WHERE clause is left off and every row is returned. Two
                ' parameters @A and @B give " WHERE [A] = @A AND [B] = @B".
                If astrWhereClause.Count > 0 Then strSQLText &= " WHERE " & Join(astrWhereClause.ToArray(), " AND ")

                Using scCmd As New SqlClient.SqlCommand(strSQLText, scConnection)
                    scCmd.CommandTimeout = 60
                    ' The same SqlParameter objects are attached to this command. A parameter
                    ' already held by another command's collection cannot be added again, so
                    ' callers must build new parameters for every call instead of reusing them.
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        sdaAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")
                    End Using
                End Using

            Catch thex As Threading.ThreadAbortException
                perft.Exception(thex)
                ' Ignore: it's just a report being closed.
                Throw
            Catch ex As Exception
                perft.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Fill: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ' Fill table using all parameters, all of which must exist in the WHERE clause. Combined with " AND ".
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        ' Same as the filtered Fill above, with strOrderBy appended after the WHERE clause.
        Using perft As New TraceObject()

            ' Retrieve all rows and columns from the PosSaleNotesTemplates table.
            ' Load into the PosSaleNotesTemplates table of dsDataSet dataset.
            Try

                Dim astrWhereClause As New List(Of String)
                Dim strSQLText As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"     ' Must quote the column name.

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)   ' Note that a space is appended to the first clause.
                Next

                If astrWhereClause.Count > 0 Then strSQLText &= " WHERE " & Join(astrWhereClause.ToArray(), " AND ")

                ' ORDER BY has to follow the WHERE clause, so it is appended only after the
                ' filters are built.
                strSQLText &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCmd As New SqlClient.SqlCommand(strSQLText, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        sdaAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")
                    End Using
                End Using

            Catch thex As Threading.ThreadAbortException
                perft.Exception(thex)
                ' Ignore: it's just a report being closed.
                Throw
            Catch ex As Exception
                perft.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Fill: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try

        End Using

    End Sub
#End Region

#Region " AND LIKE Filtered Fill "
    ' Fill table using all parameters, allowing LIKE instead of "=" where strings are used. Combined with " AND ".
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        ' Same as the AND filter, except that string values are compared with LIKE.
        Using perft As New TraceObject()

            ' Retrieve all rows and columns from the PosSaleNotesTemplates table.
            ' Load into the PosSaleNotesTemplates table of dsDataSet dataset.
            Try

                Dim astrWhereClause As New List(Of String)
                Dim strSQLText As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"     ' Must quote the column name.

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    ' Only a String value switches to LIKE, and the caller supplies any wildcards.
                    ' "Thank%" matches text beginning with "Thank", while a value with no wildcard
                    ' acts like equality. Nothing, DBNull and non-string values all use "=".
                    If TypeOf spParam.Value Is String Then
                        astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)   ' Note that a space is appended to the first clause.
                    Else
                        astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)   ' Note that a space is appended to the first clause.
                    End If
                Next

                ' Mixed example: "@SaleNotesTemplateText" = "%gift%" with "@SaleNotesTemplateID" =
                ' 3 gives " WHERE [SaleNotesTemplateText] LIKE @SaleNotesTemplateText AND
                ' [SaleNotesTemplateID] = @SaleNotesTemplateID".
                If astrWhereClause.Count > 0 Then strSQLText &= " WHERE " & Join(astrWhereClause.ToArray(), " AND ")

                Using scCmd As New SqlClient.SqlCommand(strSQLText, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        sdaAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")
                    End Using
                End Using

            Catch thex As Threading.ThreadAbortException
                perft.Exception(thex)
                ' Ignore: it's just a report being closed.
                Throw
            Catch ex As Exception
                perft.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Fill: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ' Fill table using all parameters, allowing LIKE instead of "=" where strings are used. Combined with " AND ".
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        ' Same as FillLike above, with strOrderBy appended after the WHERE clause.
        Using perft As New TraceObject()

            ' Retrieve all rows and columns from the PosSaleNotesTemplates table.
            ' Load into the PosSaleNotesTemplates table of dsDataSet dataset.
            Try

                Dim astrWhereClause As New List(Of String)
                Dim strSQLText As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"     ' Must quote the column name.

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    If TypeOf spParam.Value Is String Then
                        astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)   ' Note that a space is appended to the first clause.
                    Else
                        astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)   ' Note that a space is appended to the first clause.
                    End If
                Next

                If astrWhereClause.Count > 0 Then strSQLText &= " WHERE " & Join(astrWhereClause.ToArray(), " AND ")

                strSQLText &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCmd As New SqlClient.SqlCommand(strSQLText, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        sdaAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")
                    End Using
                End Using

            Catch thex As Threading.ThreadAbortException
                perft.Exception(thex)
                ' Ignore: it's just a report being closed.
                Throw
            Catch ex As Exception
                perft.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Fill: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try

        End Using

    End Sub
#End Region

#Region " Overloads for RowID Lookup Fill "
    ''' <summary>
    ''' Returns only rows whose SaleNotesTemplateID equals the given value. No match adds no rows;
    ''' the dataset table is still created if absent.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal intSaleNotesTemplateID As Integer)

        Using perft As New TraceObject()

            ' Retrieve all rows and columns from the PosSaleNotesTemplates table.
            ' Load into the PosSaleNotesTemplates table of dsDataSet dataset.
            Try

                Dim strSQLText As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"     ' Must quote the column name.
                Using scCmd As New SqlClient.SqlCommand(strSQLText, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        sdaAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")
                    End Using
                End Using

            Catch thex As Threading.ThreadAbortException
                perft.Exception(thex)
                ' Ignore: it's just a report being closed.
                Throw
            Catch ex As Exception
                perft.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Fill: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Same ID lookup as above, sorted by strOrderBy. The sort text is still required even though
    ''' the filter is on a single ID.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal intSaleNotesTemplateID As Integer)

        Using perft As New TraceObject()

            ' Retrieve all rows and columns from the PosSaleNotesTemplates table.
            ' Load into the PosSaleNotesTemplates table of dsDataSet dataset.
            Try

                Dim strSQLText As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)     ' Must quote the column name.
                Using scCmd As New SqlClient.SqlCommand(strSQLText, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        sdaAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")
                    End Using
                End Using

            Catch thex As Threading.ThreadAbortException
                perft.Exception(thex)
                ' Ignore: it's just a report being closed.
                Throw
            Catch ex As Exception
                perft.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Fill: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try

        End Using

    End Sub
#End Region

#Region " Overloads for RowID Lookup Fill (with existing txn) "
    ''' <summary>
    ''' Loads every row, with no ID filter, inside the caller's transaction. scConnection must be
    ''' the connection the transaction belongs to.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)

        Using perft As New TraceObject()

            ' Retrieve all rows and columns from the PosSaleNotesTemplates table.
            ' Load into the PosSaleNotesTemplates table of dsDataSet dataset.
            Try

                Dim strSQLText As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"     ' Must quote the column name.
                ' The command must carry the transaction. SqlClient refuses to run a command on a
                ' connection with a pending local transaction unless that transaction is assigned
                ' to it. For the same reason, the overloads without a transaction fail on such a
                ' connection.
                Using scCmd As New SqlClient.SqlCommand(strSQLText, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        sdaAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")
                    End Using
                End Using

            Catch thex As Threading.ThreadAbortException
                perft.Exception(thex)
                ' Ignore: it's just a report being closed.
                Throw
            Catch ex As Exception
                perft.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Fill: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Loads every row inside the caller's transaction, sorted by strOrderBy.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)

        Using perft As New TraceObject()

            ' Retrieve all rows and columns from the PosSaleNotesTemplates table.
            ' Load into the PosSaleNotesTemplates table of dsDataSet dataset.
            Try

                Dim strSQLText As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)     ' Must quote the column name.
                Using scCmd As New SqlClient.SqlCommand(strSQLText, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        sdaAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")
                    End Using
                End Using

            Catch thex As Threading.ThreadAbortException
                perft.Exception(thex)
                ' Ignore: it's just a report being closed.
                Throw
            Catch ex As Exception
                perft.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Fill: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try

        End Using

    End Sub
#End Region

#Region " AND Filter Fill with Txn "
    ' Fill table using all parameters, all of which must exist in the WHERE clause. Combined with " AND ".
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        ' AND filter run inside stTransaction, so rows written earlier in that transaction are
        ' visible to this query.
        Using perft As New TraceObject()

            ' Retrieve all rows and columns from the PosSaleNotesTemplates table.
            ' Load into the PosSaleNotesTemplates table of dsDataSet dataset.
            Try

                Dim astrWhereClause As New List(Of String)
                Dim strSQLText As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"     ' Must quote the column name.

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)   ' Note that a space is appended to the first clause.
                Next

                If astrWhereClause.Count > 0 Then strSQLText &= " WHERE " & Join(astrWhereClause.ToArray(), " AND ")

                Using scCmd As New SqlClient.SqlCommand(strSQLText, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        sdaAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")
                    End Using
                End Using

            Catch thex As Threading.ThreadAbortException
                perft.Exception(thex)
                ' Ignore: it's just a report being closed.
                Throw
            Catch ex As Exception
                perft.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Fill: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ' Fill table using all parameters, all of which must exist in the WHERE clause. Combined with " AND ".
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        ' AND filter inside stTransaction, with strOrderBy appended after the WHERE clause.
        Using perft As New TraceObject()

            ' Retrieve all rows and columns from the PosSaleNotesTemplates table.
            ' Load into the PosSaleNotesTemplates table of dsDataSet dataset.
            Try

                Dim astrWhereClause As New List(Of String)
                Dim strSQLText As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"     ' Must quote the column name.

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)   ' Note that a space is appended to the first clause.
                Next

                If astrWhereClause.Count > 0 Then strSQLText &= " WHERE " & Join(astrWhereClause.ToArray(), " AND ")

                strSQLText &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCmd As New SqlClient.SqlCommand(strSQLText, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        sdaAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")
                    End Using
                End Using

            Catch thex As Threading.ThreadAbortException
                perft.Exception(thex)
                ' Ignore: it's just a report being closed.
                Throw
            Catch ex As Exception
                perft.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Fill: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try

        End Using

    End Sub
#End Region

#Region " AND LIKE Filtered Fill with Txn "
    ' Fill table using all parameters, allowing LIKE instead of "=" where necessary. Combined with " AND ".
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        ' LIKE filter run inside stTransaction. The same rules apply: String values use LIKE, all
        ' others use "=".
        Using perft As New TraceObject()

            ' Retrieve all rows and columns from the PosSaleNotesTemplates table.
            ' Load into the PosSaleNotesTemplates table of dsDataSet dataset.
            Try

                Dim astrWhereClause As New List(Of String)
                Dim strSQLText As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"     ' Must quote the column name.

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    If TypeOf spParam.Value Is String Then
                        astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)   ' Note that a space is appended to the first clause.
                    Else
                        astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)   ' Note that a space is appended to the first clause.
                    End If
                Next

                If astrWhereClause.Count > 0 Then strSQLText &= " WHERE " & Join(astrWhereClause.ToArray(), " AND ")

                Using scCmd As New SqlClient.SqlCommand(strSQLText, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        sdaAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")
                    End Using
                End Using

            Catch thex As Threading.ThreadAbortException
                perft.Exception(thex)
                ' Ignore: it's just a report being closed.
                Throw
            Catch ex As Exception
                perft.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Fill: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ' Fill table using all parameters, allowing LIKE instead of "=" where necessary. Combined with " AND ".
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        ' LIKE filter inside stTransaction, with strOrderBy appended after the WHERE clause.
        Using perft As New TraceObject()

            ' Retrieve all rows and columns from the PosSaleNotesTemplates table.
            ' Load into the PosSaleNotesTemplates table of dsDataSet dataset.
            Try

                Dim astrWhereClause As New List(Of String)
                Dim strSQLText As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"     ' Must quote the column name.

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    If TypeOf spParam.Value Is String Then
                        astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)   ' Note that a space is appended to the first clause.
                    Else
                        astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)   ' Note that a space is appended to the first clause.
                    End If
                Next

                If astrWhereClause.Count > 0 Then strSQLText &= " WHERE " & Join(astrWhereClause.ToArray(), " AND ")

                strSQLText &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCmd As New SqlClient.SqlCommand(strSQLText, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        sdaAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")
                    End Using
                End Using

            Catch thex As Threading.ThreadAbortException
                perft.Exception(thex)
                ' Ignore: it's just a report being closed.
                Throw
            Catch ex As Exception
                perft.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Fill: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try

        End Using

    End Sub
#End Region

#Region " Overload Fill with Txn for RowID Lookup "
    ''' <summary>
    ''' ID lookup run inside stTransaction, so a row inserted earlier in the same uncommitted
    ''' transaction is found.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal intSaleNotesTemplateID As Integer)

        Using perft As New TraceObject()

            ' Retrieve all rows and columns from the PosSaleNotesTemplates table.
            ' Load into the PosSaleNotesTemplates table of dsDataSet dataset.
            Try

                Dim strSQLText As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"     ' Must quote the column name.
                ' Both the connection and the transaction are passed. A transaction from a
                ' different connection makes the command fail when it runs.
                Using scCmd As New SqlClient.SqlCommand(strSQLText, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        sdaAdapter.Fill(dsDataSet, "PosSaleNotesTemplates")
                    End Using
                End Using

            Catch thex As Threading.ThreadAbortException
                perft.Exception(thex)
                ' Ignore: it's just a report being closed.
                Throw
            Catch ex As Exception
                perft.Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Fill: Error retrieving data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try

        End Using

    End Sub
#End Region

#End Region

End Class
