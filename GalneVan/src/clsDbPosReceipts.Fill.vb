Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosReceipts

#Region "Methods"

    ''' <summary>
    ''' Retrieves all records in table into dataset with sort and using like comparison
    ''' </summary>
    ''' <param name="dsDataSet">Resulting dataset to fill</param>
    ''' <param name="strOrderBy">Sort order for the result</param>
    ''' <param name="aspParams">Parameters to be used for SELECT command where clause</param>
    ''' <remarks></remarks>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)

        ' Opens its own connection and filters by LIKE for String values and "=" for others, then
        ' sorts. strOrderBy is appended verbatim after the WHERE clause, so it must be an
        ' ORDER BY list such as "[ReceiptSortOrder], [ReceiptName]".
        Using tpTrace As New TraceObject

            Try

                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lstWhereParams As New List(Of String)

                ' Build base SQL
                strSQL = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"

                ' Add WHERE conditions
                For Each aspParam In aspParams
                    ' The check runs inside the Try, so the caller receives this message as the
                    ' InnerException of the ApplicationException raised below. Trim then strips
                    ' every leading and trailing '@', so "@ReceiptName" becomes the column name
                    ' "ReceiptName".
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Only a String value gets LIKE. Any other value, including Nothing or DBNull,
                    ' falls through to "=". An integer filter on ReceiptSortOrder is therefore
                    ' always an exact match.
                    If TypeOf aspParam.Value Is String Then
                        ' The parameter name without its '@' is used as the column name. For
                        ' example, "@ReceiptName" with the value "Front%" becomes "[ReceiptName]
                        ' LIKE @ReceiptName" and matches every name starting with "Front". Each
                        ' name must therefore match a PosReceipts column exactly. A string with no
                        ' % or _ behaves like an equality test.
                        lstWhereParams.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lstWhereParams.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If

                Next

                ' Append WHERE parameters
                If lstWhereParams.Count > 0 Then
                    ' Conditions are joined with AND. For example, two parameters give "WHERE
                    ' [ReceiptName] LIKE @ReceiptName AND [ReceiptSortOrder] = @ReceiptSortOrder".
                    ' With no parameters the WHERE clause is left out and every row is returned.
                    strSQL &= " WHERE " & Join(lstWhereParams.ToArray, " AND ")
                End If

                ' Add ORDER BY
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Set up database command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The connection is built from g_strConnectionString for this call only. The
                    ' Using block disposes it even when Fill throws.
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' Allows 60 seconds per execution, twice the SqlCommand default of 30. On
                        ' expiry a SqlException is raised and wrapped below.
                        scCommand.CommandTimeout = 60
                        ' AddRange attaches the caller's own SqlParameter objects to this command.
                        ' A parameter can belong to only one command's collection, so passing the
                        ' same instances to a second call throws. That error comes back wrapped in
                        ' ApplicationException, so build fresh parameters for each call.
                        scCommand.Parameters.AddRange(aspParams)

                        ' Fill dataset
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            ' Fill appends to the "PosReceipts" table of the given dataset. Rows
                            ' already there are kept, so a second call duplicates them unless the
                            ' table has a primary key, in which case matching rows are refreshed.
                            ' Zero matching rows adds nothing.
                            sdaDataAdapter.Fill(dsDataSet, "PosReceipts")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' This handler must stay ahead of the general one, which would otherwise catch the
                ' abort and wrap it. Here the abort is traced and rethrown with its type
                ' unchanged.
                tpTrace.Exception(ex)
                ' Just throw
                Throw
            Catch ex As Exception
                ' Every other failure is rethrown as ApplicationException with the original as
                ' InnerException. This includes a timeout, an unknown column taken from a
                ' parameter name, a bad strOrderBy and the '@' check above.
                tpTrace.Exception(ex)
                ' Throw custom exception
                Throw New ApplicationException("clsDbPosReceipts.Fill: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Retrieves a single record in table into dataset
    ''' </summary>
    ''' <param name="dsDataSet">Resulting dataset to fill</param>
    ''' <param name="strReceiptName">ReceiptName to fill</param>
    ''' <remarks></remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal strReceiptName As String)

        ' Exact match on one ReceiptName over a connection opened for this call. Rows for that
        ' name already in the dataset are not removed first.
        Using tpTrace As New TraceObject

            Try

                Dim strSQL As String

                ' Build SQL
                strSQL = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts] WHERE [ReceiptName] = @ReceiptName"

                ' Set up database command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers NVarChar from the String. A Nothing name leaves the
                        ' parameter without a value, so SQL Server reports it as not supplied and
                        ' the call fails. A '%' in the name is compared literally.
                        scCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)

                        ' Fill dataset
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "PosReceipts")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tpTrace.Exception(ex)
                ' Just throw
                Throw
            Catch ex As Exception
                tpTrace.Exception(ex)
                ' Throw custom exception
                Throw New ApplicationException("clsDbPosReceipts.Fill: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Retrieves a single record in table into dataset with sort
    ''' </summary>
    ''' <param name="dsDataSet">Resulting dataset to fill</param>
    ''' <param name="strOrderBy">Sort order for the result</param>
    ''' <param name="strReceiptName">ReceiptName to fill</param>
    ''' <remarks></remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal strReceiptName As String)

        ' Same lookup as Fill by name, with strOrderBy appended verbatim after the WHERE clause.
        Using tpTrace As New TraceObject

            Try

                Dim strSQL As String

                ' Build SQL
                strSQL = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts] WHERE [ReceiptName] = @ReceiptName ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Set up database command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)

                        ' Fill dataset
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "PosReceipts")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tpTrace.Exception(ex)
                ' Just throw
                Throw
            Catch ex As Exception
                tpTrace.Exception(ex)
                ' Throw custom exception
                Throw New ApplicationException("clsDbPosReceipts.Fill: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Retrieves all records in table into dataset
    ''' </summary>
    ''' <param name="dsDataSet">Resulting dataset to fill</param>
    ''' <param name="scConnection">SqlConnection object to use for connection</param>
    ''' <remarks></remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)

        ' Reads every row over the caller's connection, which this method never closes or
        ' disposes.
        Using tpTrace As New TraceObject

            Try

                Dim strSQL As String

                ' Build SQL
                strSQL = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"

                ' Set up database command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    ' Fill dataset
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        ' If scConnection is closed, Fill opens it for the read and closes it
                        ' again. If it is already open, it is left open. The same holds for every
                        ' overload that takes a connection.
                        sdaDataAdapter.Fill(dsDataSet, "PosReceipts")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tpTrace.Exception(ex)
                ' Just throw
                Throw
            Catch ex As Exception
                tpTrace.Exception(ex)
                ' Throw custom exception
                Throw New ApplicationException("clsDbPosReceipts.Fill: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Retrieves all records in table into dataset with sort
    ''' </summary>
    ''' <param name="dsDataSet">Resulting dataset to fill</param>
    ''' <param name="strOrderBy">Sort order for the result</param>
    ''' <param name="scConnection">SqlConnection object to use for connection</param>
    ''' <remarks></remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)

        ' Every row over the caller's connection, with strOrderBy appended verbatim. It must be an
        ' ORDER BY list.
        Using tpTrace As New TraceObject

            Try

                Dim strSQL As String

                ' Build SQL
                strSQL = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Set up database command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    ' Fill dataset
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosReceipts")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tpTrace.Exception(ex)
                ' Just throw
                Throw
            Catch ex As Exception
                tpTrace.Exception(ex)
                ' Throw custom exception
                Throw New ApplicationException("clsDbPosReceipts.Fill: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Retrieves all records in table into dataset with where clause
    ''' </summary>
    ''' <param name="dsDataSet">Resulting dataset to fill</param>
    ''' <param name="scConnection">SqlConnection object to use for connection</param>
    ''' <remarks></remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        ' Exact matches only, even for String values, unlike FillLike. A '%' in a value is
        ' therefore compared literally. Parameter names double as column names.
        Using tpTrace As New TraceObject

            Try

                Dim strSQL As String

                ' Build base SQL
                strSQL = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"

                ' Add WHERE conditions
                Dim aspParam As SqlParameter
                Dim lstWhereParams As New List(Of String)

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' The column is the parameter name without its '@'. For example,
                    ' "@ReceiptSortOrder" gives "[ReceiptSortOrder] = @ReceiptSortOrder".
                    lstWhereParams.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next

                If lstWhereParams.Count > 0 Then
                    ' Conditions are joined with AND. No parameters means no WHERE clause and all
                    ' rows.
                    strSQL &= " WHERE " & Join(lstWhereParams.ToArray, " AND ")
                End If

                ' Set up database command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    ' Fill dataset
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosReceipts")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tpTrace.Exception(ex)
                ' Just throw
                Throw
            Catch ex As Exception
                tpTrace.Exception(ex)
                ' Throw custom exception
                Throw New ApplicationException("clsDbPosReceipts.Fill: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Retrieves all records in table into dataset with sort and where clause
    ''' </summary>
    ''' <param name="dsDataSet">Resulting dataset to fill</param>
    ''' <param name="strOrderBy">Sort order for the result</param>
    ''' <param name="scConnection">SqlConnection object to use for connection</param>
    ''' <remarks></remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        ' Exact-match filter as in Fill with parameters, followed by strOrderBy appended verbatim.
        ' The WHERE clause must precede the ORDER BY, so the order of these steps is fixed.
        Using tpTrace As New TraceObject

            Try

                Dim strSQL As String

                ' Build base SQL
                strSQL = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"

                ' Add WHERE conditions
                Dim aspParam As SqlParameter
                Dim lstWhereParams As New List(Of String)

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    lstWhereParams.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next

                If lstWhereParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhereParams.ToArray, " AND ")
                End If

                ' Add ORDER BY
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Set up database command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The caller's parameter objects are attached to this command. Reusing them in
                    ' another call throws, so create new ones each time.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Fill dataset
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosReceipts")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tpTrace.Exception(ex)
                ' Just throw
                Throw
            Catch ex As Exception
                tpTrace.Exception(ex)
                ' Throw custom exception
                Throw New ApplicationException("clsDbPosReceipts.Fill: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Retrieves all records in table into dataset with where like clause
    ''' </summary>
    ''' <param name="dsDataSet">Resulting dataset to fill</param>
    ''' <param name="scConnection">SqlConnection object to use for connection</param>
    ''' <remarks></remarks>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        ' Same filter rules as FillLikeSort, String values use LIKE and others use "=", but on the
        ' caller's connection and with no ORDER BY, so row order is not defined.
        Using tpTrace As New TraceObject

            Try

                Dim strSQL As String

                ' Build base SQL
                strSQL = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"

                ' Add WHERE conditions
                Dim aspParam As SqlParameter
                Dim lstWhereParams As New List(Of String)

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' A String value holding Nothing is not a String here, so it gets "=" and the
                    ' query fails for a missing parameter value.
                    If TypeOf aspParam.Value Is String Then
                        lstWhereParams.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lstWhereParams.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next

                If lstWhereParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhereParams.ToArray, " AND ")
                End If

                ' Set up database command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    ' Fill dataset
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosReceipts")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tpTrace.Exception(ex)
                ' Just throw
                Throw
            Catch ex As Exception
                tpTrace.Exception(ex)
                ' Throw custom exception
                Throw New ApplicationException("clsDbPosReceipts.Fill: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Retrieves all records in table into dataset with sort and where like clause
    ''' </summary>
    ''' <param name="dsDataSet">Resulting dataset to fill</param>
    ''' <param name="strOrderBy">Sort order for the result</param>
    ''' <param name="scConnection">SqlConnection object to use for connection</param>
    ''' <remarks></remarks>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        ' LIKE filter for String values, "=" for others, on the caller's connection, followed by
        ' strOrderBy appended verbatim.
        Using tpTrace As New TraceObject

            Try

                Dim strSQL As String

                ' Build base SQL
                strSQL = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"

                ' Add WHERE conditions
                Dim aspParam As SqlParameter
                Dim lstWhereParams As New List(Of String)

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    If TypeOf aspParam.Value Is String Then
                        lstWhereParams.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lstWhereParams.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next

                If lstWhereParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhereParams.ToArray, " AND ")
                End If

                ' Add ORDER BY
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Set up database command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    ' Fill dataset
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosReceipts")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tpTrace.Exception(ex)
                ' Just throw
                Throw
            Catch ex As Exception
                tpTrace.Exception(ex)
                ' Throw custom exception
                Throw New ApplicationException("clsDbPosReceipts.Fill: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Retrieves a single record in table into dataset
    ''' </summary>
    ''' <param name="dsDataSet">Resulting dataset to fill</param>
    ''' <param name="scConnection">SqlConnection object to use for connection</param>
    ''' <param name="strReceiptName">ReceiptName to fill</param>
    ''' <remarks></remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal strReceiptName As String)

        ' Exact match on one ReceiptName over the caller's connection. The connection is left as
        ' Fill found it, open or closed.
        Using tpTrace As New TraceObject

            Try

                Dim strSQL As String

                ' Build SQL
                strSQL = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts] WHERE [ReceiptName] = @ReceiptName"

                ' Set up database command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' A Nothing name leaves the parameter without a value and the command fails.
                    ' Pass a real string.
                    scCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)

                    ' Fill dataset
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosReceipts")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tpTrace.Exception(ex)
                ' Just throw
                Throw
            Catch ex As Exception
                tpTrace.Exception(ex)
                ' Throw custom exception
                Throw New ApplicationException("clsDbPosReceipts.Fill: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Retrieves a single record in table into dataset with sort
    ''' </summary>
    ''' <param name="dsDataSet">Resulting dataset to fill</param>
    ''' <param name="strOrderBy">Sort order for the result</param>
    ''' <param name="scConnection">SqlConnection object to use for connection</param>
    ''' <param name="strReceiptName">ReceiptName to fill</param>
    ''' <remarks></remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal strReceiptName As String)

        ' Lookup by name over the caller's connection, with strOrderBy appended verbatim after the
        ' WHERE clause.
        Using tpTrace As New TraceObject

            Try

                Dim strSQL As String

                ' Build SQL
                strSQL = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts] WHERE [ReceiptName] = @ReceiptName ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Set up database command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)

                    ' Fill dataset
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosReceipts")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tpTrace.Exception(ex)
                ' Just throw
                Throw
            Catch ex As Exception
                tpTrace.Exception(ex)
                ' Throw custom exception
                Throw New ApplicationException("clsDbPosReceipts.Fill: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Retrieves all records in table into dataset that are part of transaction
    ''' </summary>
    ''' <param name="dsDataSet">Resulting dataset to fill</param>
    ''' <param name="scConnection">SqlConnection object to use for connection</param>
    ''' <param name="stTransaction">SqlTransaction object to use for connection</param>
    ''' <remarks></remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

        ' Reads every row inside stTransaction. When scConnection has a pending local transaction,
        ' SqlCommand must be given it or execution throws InvalidOperationException. stTransaction
        ' must belong to scConnection. The read sees that transaction's own uncommitted changes.
        Using tpTrace As New TraceObject

            Try

                Dim strSQL As String

                ' Build SQL
                strSQL = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"

                ' Set up database command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' Fill dataset
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        ' A failure here is wrapped and rethrown but does not roll back
                        ' stTransaction. That is left to its owner.
                        sdaDataAdapter.Fill(dsDataSet, "PosReceipts")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tpTrace.Exception(ex)
                ' Just throw
                Throw
            Catch ex As Exception
                tpTrace.Exception(ex)
                ' Throw custom exception
                Throw New ApplicationException("clsDbPosReceipts.Fill: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Retrieves all records in table into dataset with sort that are part of transaction
    ''' </summary>
    ''' <param name="dsDataSet">Resulting dataset to fill</param>
    ''' <param name="strOrderBy">Sort order for the result</param>
    ''' <param name="scConnection">SqlConnection object to use for connection</param>
    ''' <param name="stTransaction">SqlTransaction object to use for connection</param>
    ''' <remarks></remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

        ' Every row inside stTransaction, with strOrderBy appended verbatim. stTransaction must
        ' belong to scConnection.
        Using tpTrace As New TraceObject

            Try

                Dim strSQL As String

                ' Build SQL
                strSQL = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Set up database command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' Fill dataset
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosReceipts")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tpTrace.Exception(ex)
                ' Just throw
                Throw
            Catch ex As Exception
                tpTrace.Exception(ex)
                ' Throw custom exception
                Throw New ApplicationException("clsDbPosReceipts.Fill: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Retrieves all records in table into dataset with where clause that are part of transaction
    ''' </summary>
    ''' <param name="dsDataSet">Resulting dataset to fill</param>
    ''' <param name="scConnection">SqlConnection object to use for connection</param>
    ''' <param name="stTransaction">SqlTransaction object to use for connection</param>
    ''' <remarks></remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

        ' Exact-match filter inside stTransaction. Parameter names without '@' must be PosReceipts
        ' column names.
        Using tpTrace As New TraceObject

            Try

                Dim strSQL As String

                ' Build base SQL
                strSQL = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"

                ' Add WHERE conditions
                Dim aspParam As SqlParameter
                Dim lstWhereParams As New List(Of String)

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' The comparison is always "=", so String values are not pattern-matched here.
                    lstWhereParams.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next

                If lstWhereParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhereParams.ToArray, " AND ")
                End If

                ' Set up database command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    ' Fill dataset
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosReceipts")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tpTrace.Exception(ex)
                ' Just throw
                Throw
            Catch ex As Exception
                tpTrace.Exception(ex)
                ' Throw custom exception
                Throw New ApplicationException("clsDbPosReceipts.Fill: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Retrieves all records in table into dataset with sort and where clause that are part of transaction
    ''' </summary>
    ''' <param name="dsDataSet">Resulting dataset to fill</param>
    ''' <param name="strOrderBy">Sort order for the result</param>
    ''' <param name="scConnection">SqlConnection object to use for connection</param>
    ''' <param name="stTransaction">SqlTransaction object to use for connection</param>
    ''' <remarks></remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

        ' Exact-match filter inside stTransaction, then strOrderBy appended verbatim. The WHERE
        ' clause must come before the ORDER BY.
        Using tpTrace As New TraceObject

            Try

                Dim strSQL As String

                ' Build base SQL
                strSQL = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"

                ' Add WHERE conditions
                Dim aspParam As SqlParameter
                Dim lstWhereParams As New List(Of String)

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    lstWhereParams.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next

                If lstWhereParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhereParams.ToArray, " AND ")
                End If

                ' Add ORDER BY
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Set up database command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The caller's parameters become owned by this command's collection. Pass
                    ' fresh instances on each call.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Fill dataset
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosReceipts")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tpTrace.Exception(ex)
                ' Just throw
                Throw
            Catch ex As Exception
                tpTrace.Exception(ex)
                ' Throw custom exception
                Throw New ApplicationException("clsDbPosReceipts.Fill: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Retrieves all records in table into dataset with where like clause that are part of transaction
    ''' </summary>
    ''' <param name="dsDataSet">Resulting dataset to fill</param>
    ''' <param name="scConnection">SqlConnection object to use for connection</param>
    ''' <param name="stTransaction">SqlTransaction object to use for connection</param>
    ''' <remarks></remarks>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

        ' LIKE for String values and "=" for others, run inside stTransaction with no ORDER BY. An
        ' empty parameter list returns every row.
        Using tpTrace As New TraceObject

            Try

                Dim strSQL As String

                ' Build base SQL
                strSQL = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"

                ' Add WHERE conditions
                Dim aspParam As SqlParameter
                Dim lstWhereParams As New List(Of String)

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Only a String value triggers LIKE. Numbers, Nothing and DBNull get "=".
                    If TypeOf aspParam.Value Is String Then
                        lstWhereParams.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lstWhereParams.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next

                If lstWhereParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhereParams.ToArray, " AND ")
                End If

                ' Set up database command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    ' Fill dataset
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosReceipts")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tpTrace.Exception(ex)
                ' Just throw
                Throw
            Catch ex As Exception
                tpTrace.Exception(ex)
                ' Throw custom exception
                Throw New ApplicationException("clsDbPosReceipts.Fill: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

#End Region

End Class
