' Reads and deletes rows of the Customer table with ADO.NET, either one customer by its
' fldCustomerID or the rows matched by caller-supplied SqlParameters. For a parameter filter, each
' parameter's name without the leading '@' is used as the column name, and the conditions are
' joined with AND. The Fill, FillSort, FillLike and FillLikeSort overloads load their results into
' the DataSet table named "Customer" through a SqlDataAdapter. The Delete overloads run a DELETE
' with the same kind of WHERE clause, either on a connection they open themselves from
' modGlobals.g_strConnectionString or on a connection and optional transaction from the caller.
' LookupDataRowFromTable does not query the database; it turns parameters into a DataTable filter
' expression and searches rows already loaded in memory. Each method runs inside a
' modPerformance.TraceObject and rethrows failures other than thread aborts as
' ApplicationException, keeping the original as the inner exception.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports Valtatia.Logging

Partial Public NotInheritable Class clsDbCustomer
    
#Region "   Table Access Methods"

    ''' <summary>
    ''' Loads the Customer rows whose fldCustomerID equals lngfldCustomerID, sorted by strOrderBy.
    ''' The command gets no transaction, so scConnection must not have a pending local transaction,
    ''' because SqlClient rejects such a command. Loaded rows are added to whatever the "Customer"
    ''' table already holds; if that table has a primary key, rows with a matching key are refreshed
    ''' instead of duplicated.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, _
                               ByVal strOrderBy As String, _
                               ByVal scConnection As SqlConnection, _
                               ByVal lngfldCustomerID As Int64)

        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                ' strOrderBy is put into the SQL unchanged after ORDER BY, so it must be a
                ' column list that is valid for this SELECT, such as "[fldCustomerName]
                ' DESC".
                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], " & _
                         "[fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], " & _
                         "[fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " & _
                         "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], " & _
                         "[IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] " & _
                         "FROM [Customer] " & _
                         "WHERE [fldCustomerID] = @fldCustomerID " & _
                         "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' The ID is bound as a parameter, so only strOrderBy is spliced into the SQL text;
                ' an Int64 passed to AddWithValue is sent as a bigint.
                Using scCmd As New SqlCommand(strSQL, scConnection)
                    ' Sixty seconds replaces the default command timeout of thirty; a query that
                    ' runs longer raises a SqlException, which the general catch below wraps.
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                    Using sdaAdapter As New SqlDataAdapter(scCmd)

                        ' If the connection is closed, SqlDataAdapter.Fill opens it and closes it
                        ' again afterwards; an open connection is left open. The "Customer" table
                        ' is created in dsDataSet if it does not exist yet.
                        sdaAdapter.Fill(dsDataSet, "Customer")

                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ' This catch must come before the general one, so a thread abort is traced and
                ' rethrown as-is instead of being wrapped as ApplicationException.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Callers therefore see ApplicationException for any SQL or parameter error; the
                ' message starts with the table name and ends with the original message.
                Throw New ApplicationException("clsDbCustomer.Fill: Error retrieving data from table ""Customer"": " & _
                                               ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Loads every row of Customer with no filter or ordering. stTransaction may be Nothing when
    ''' the connection has no pending transaction; when set, it must belong to scConnection.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
                           ByVal scConnection As SqlConnection, _
                           ByVal stTransaction As SqlTransaction)
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], " & _
                         "[fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], " & _
                         "[fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " & _
                         "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], " & _
                         "[IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] " & _
                         "FROM [Customer]"
                Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCmd)

                        ' Fill appends or merges into the existing "Customer" table, so calling
                        ' this twice without clearing the table keeps the first load's rows.
                        sdaAdapter.Fill(dsDataSet, "Customer")

                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Fill: Error retrieving data from table ""Customer"": " & _
                                               ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads every Customer row, sorted by strOrderBy, inside the optional transaction.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, _
                               ByVal strOrderBy As String, _
                               ByVal scConnection As SqlConnection, _
                               ByVal stTransaction As SqlTransaction)
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                ' When strOrderBy is Nothing or empty, "(SELECT NULL)" keeps the ORDER BY clause
                ' valid without sorting on anything, so SQL Server returns rows in no guaranteed
                ' order.
                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], " & _
                         "[fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], " & _
                         "[fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " & _
                         "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], " & _
                         "[IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] " & _
                         "FROM [Customer] " & _
                         "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCmd)

                        sdaAdapter.Fill(dsDataSet, "Customer")

                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Fill: Error retrieving data from table ""Customer"": " & _
                                               ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
                           ByVal scConnection As SqlConnection, _
                           ByVal stTransaction As SqlTransaction, _
                           ByVal ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim alWhere As New List(Of String)
                Dim pFld As SqlParameter

                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], " & _
                         "[fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], " & _
                         "[fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " & _
                         "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], " & _
                         "[IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] " & _
                         "FROM [Customer]"

                For Each pFld In aspParams
                    ' The parameter name serves both as the SQL placeholder and, without '@', as
                    ' the column name, so a name without the prefix is refused before any SQL
                    ' runs.
                    If Not pFld.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pFld.ParameterName)
                    End If

                    ' Trim removes '@' from both ends of the name, so "@fldCustomerCode" becomes
                    ' the column [fldCustomerCode]. The name must match a Customer column exactly,
                    ' or SQL Server reports an invalid column name. A parameter whose value is
                    ' DBNull.Value matches no rows, because "= NULL" is never true under default
                    ' ANSI_NULLS settings.
                    alWhere.Add("[" & pFld.ParameterName.Trim("@"c) & "] = " & pFld.ParameterName)
                Next
                ' With an empty parameter array, no WHERE clause is added and every row is loaded,
                ' as in the unfiltered Fill.
                If alWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(alWhere.ToArray, " AND ")
                End If

                Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    ' The caller's SqlParameter objects are attached to this command as they are,
                    ' and ADO.NET lets a parameter belong to only one command's collection, so
                    ' each call needs newly built parameters.
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCmd)

                        sdaAdapter.Fill(dsDataSet, "Customer")

                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Fill: Error retrieving data from table ""Customer"": " & _
                                               ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same equality filter as the parameter Fill, followed by an ORDER BY built from strOrderBy,
    ''' which must be a valid SQL column list since it goes into the text unchanged.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, _
                               ByVal strOrderBy As String, _
                               ByVal scConnection As SqlConnection, _
                               ByVal stTransaction As SqlTransaction, _
                               ByVal ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim alWhere As New List(Of String)
                Dim pFld As SqlParameter

                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], " & _
                         "[fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], " & _
                         "[fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " & _
                         "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], " & _
                         "[IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] " & _
                         "FROM [Customer]"

                For Each pFld In aspParams
                    If Not pFld.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pFld.ParameterName)
                    End If

                    alWhere.Add("[" & pFld.ParameterName.Trim("@"c) & "] = " & pFld.ParameterName)
                Next
                If alWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(alWhere.ToArray, " AND ")
                End If
                ' ORDER BY is appended after the optional WHERE, as SQL requires; an empty
                ' strOrderBy falls back to "(SELECT NULL)", meaning no particular order.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCmd)

                        sdaAdapter.Fill(dsDataSet, "Customer")

                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Fill: Error retrieving data from table ""Customer"": " & _
                                               ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, _
                               ByVal scConnection As SqlConnection, _
                               ByVal stTransaction As SqlTransaction, _
                               ByVal ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim alWhere As New List(Of String)
                Dim pFld As SqlParameter

                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], " & _
                         "[fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], " & _
                         "[fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " & _
                         "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], " & _
                         "[IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] " & _
                         "FROM [Customer]"
                For Each pFld In aspParams
                    If Not pFld.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pFld.ParameterName)
                    End If

                    ' Only values whose runtime type is String take the LIKE branch; numbers,
                    ' booleans and DBNull.Value use "=". A string without wildcards behaves like
                    ' equality, except that '%', '_' and '[' inside it still act as pattern
                    ' characters.
                    If TypeOf pFld.Value Is String Then
                        alWhere.Add("[" & pFld.ParameterName.Trim("@"c) & "] LIKE " & pFld.ParameterName)
                    Else
                        alWhere.Add("[" & pFld.ParameterName.Trim("@"c) & "] = " & pFld.ParameterName)
                    End If
                Next
                If alWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(alWhere.ToArray, " AND ")
                End If

                Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCmd)

                        sdaAdapter.Fill(dsDataSet, "Customer")

                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Fill: Error retrieving data from table ""Customer"": " & _
                                               ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines FillLike's filter (LIKE for strings, "=" for other values) with FillSort's ORDER BY
    ''' handling.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, _
                                   ByVal strOrderBy As String, _
                                   ByVal scConnection As SqlConnection, _
                                   ByVal stTransaction As SqlTransaction, _
                                   ByVal ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim alWhere As New List(Of String)
                Dim pFld As SqlParameter

                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], " & _
                         "[fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], " & _
                         "[fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " & _
                         "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], " & _
                         "[IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] " & _
                         "FROM [Customer]"
                For Each pFld In aspParams
                    If Not pFld.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pFld.ParameterName)
                    End If

                    If TypeOf pFld.Value Is String Then
                        alWhere.Add("[" & pFld.ParameterName.Trim("@"c) & "] LIKE " & pFld.ParameterName)
                    Else
                        alWhere.Add("[" & pFld.ParameterName.Trim("@"c) & "] = " & pFld.ParameterName)
                    End If
                Next
                If alWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(alWhere.ToArray, " AND ")
                End If
                ' The sort text is appended last, so it may refer to any selected column, such as
                ' "[fldCustomerCode]".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCmd)

                        sdaAdapter.Fill(dsDataSet, "Customer")

                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Fill: Error retrieving data from table ""Customer"": " & _
                                               ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads the rows with the given fldCustomerID inside the optional transaction, with no ORDER
    ''' BY.
    ''' </summary>
    Friend Shared Sub Fill( _
                ByVal dsDataSet As DataSet, _
                ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction, _
                ByVal lngfldCustomerID As Int64)

        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String

                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], " & _
                         "[fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], " & _
                         "[fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " & _
                         "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], " & _
                         "[IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] " & _
                         "FROM [Customer] " & _
                         "WHERE [fldCustomerID] = @fldCustomerID"
                Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                    Using sdaAdapter As New SqlDataAdapter(scCmd)

                        sdaAdapter.Fill(dsDataSet, "Customer")

                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Fill: Error retrieving data from table ""Customer"": " & _
                                               ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes the row or rows with the given fldCustomerID on a new connection of its own.
    ''' </summary>
    Friend Shared Sub Delete( _
                ByVal lngfldCustomerID As Int64)

        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String

                strSQL = "DELETE FROM [Customer] " & _
                         "WHERE [fldCustomerID] = @fldCustomerID"

                ' This connection is separate from any connection the caller holds, so the delete
                ' commits at once and is not part of any caller transaction; if another
                ' transaction holds locks on those rows, the delete waits and can fail after the
                ' 60-second timeout.
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()

                    Using scCmd As New SqlCommand(strSQL, scConnection)
                        scCmd.CommandTimeout = 60
                        scCmd.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                        ' The affected-row count is discarded, so deleting an ID that does not
                        ' exist completes without error.
                        scCmd.ExecuteNonQuery()
                    End Using

                    ' The explicit Close covers normal completion; if an exception is raised, End
                    ' Using still closes and disposes the connection.
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Delete: Error deleting data from table ""Customer"": " & _
                                               ex.Message, ex)
            End Try
        End Using

    End Sub
    ''' <summary>
    ''' Deletes the rows matching every given parameter on a new connection. With no parameters, the
    ''' statement has no WHERE clause and removes every row in Customer.
    ''' </summary>
    Friend Shared Sub Delete(ByVal ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim alWhere As New List(Of String)
                Dim pFld As SqlParameter

                strSQL = "DELETE FROM [Customer]"

                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()

                    ' Parameter names are checked only after the connection is open; if a name is
                    ' rejected, the exception still passes through End Using, which closes the
                    ' connection.
                    For Each pFld In aspParams
                        If Not pFld.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pFld.ParameterName)
                        End If

                        alWhere.Add("[" & pFld.ParameterName.Trim("@"c) & "] = " & pFld.ParameterName)
                    Next
                    ' The WHERE clause is added only when at least one parameter was given; an
                    ' empty array therefore leaves a DELETE of the whole table.
                    If alWhere.Count > 0 Then
                        strSQL &= " WHERE " & Join(alWhere.ToArray, " AND ")
                    End If

                    Using scCmd As New SqlCommand(strSQL, scConnection)
                        scCmd.CommandTimeout = 60
                        scCmd.Parameters.AddRange(aspParams)
                        scCmd.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Delete: Error deleting data from table ""Customer"": " & _
                                               ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Deletes by ID on the caller's connection. ExecuteNonQuery does not open connections, so
    ''' scConnection must already be open, and it must not have a pending local transaction because
    ''' the command has none.
    ''' </summary>
    Friend Shared Sub Delete( _
                ByVal scConnection As SqlConnection, _
                ByVal lngfldCustomerID As Int64)

        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String

                strSQL = "DELETE FROM [Customer] " & _
                         "WHERE [fldCustomerID] = @fldCustomerID"
                Using scCmd As New SqlCommand(strSQL, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                    ' The number of deleted rows is not returned, so callers cannot tell here
                    ' whether any row matched.
                    scCmd.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Delete: Error deleting data from table ""Customer"": " & _
                                               ex.Message, ex)
            End Try
        End Using

    End Sub
    ''' <summary>
    ''' Deletes rows matching every parameter on the caller's open connection, with no transaction;
    ''' column names come from the parameter names as in the Fill overloads.
    ''' </summary>
    Friend Shared Sub Delete( _
                ByVal scConnection As SqlConnection, _
                ByVal ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String
                Dim alWhere As New List(Of String)
                Dim pFld As SqlParameter

                strSQL = "DELETE FROM [Customer]"

                For Each pFld In aspParams
                    If Not pFld.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pFld.ParameterName)
                    End If

                    alWhere.Add("[" & pFld.ParameterName.Trim("@"c) & "] = " & pFld.ParameterName)
                Next
                ' With an empty parameter array, no WHERE clause is added and every row in
                ' Customer is deleted.
                If alWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(alWhere.ToArray, " AND ")
                End If

                Using scCmd As New SqlCommand(strSQL, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    scCmd.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Delete: Error deleting data from table ""Customer"": " & _
                                               ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Deletes by ID as part of stTransaction, so a later rollback by the caller restores the row;
    ''' stTransaction must belong to scConnection.
    ''' </summary>
    Friend Shared Sub Delete( _
                ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction, _
                ByVal lngfldCustomerID As Int64)

        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String

                strSQL = "DELETE FROM [Customer] " & _
                         "WHERE [fldCustomerID] = @fldCustomerID"
                Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                    scCmd.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Delete: Error deleting data from table ""Customer"": " & _
                                               ex.Message, ex)
            End Try
        End Using

    End Sub
    ''' <summary>
    ''' Parameter-filtered delete inside the caller's transaction; the caller commits or rolls it
    ''' back.
    ''' </summary>
    Friend Shared Sub Delete( _
                ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction, _
                ByVal ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String
                Dim alWhere As New List(Of String)
                Dim pFld As SqlParameter

                strSQL = "DELETE FROM [Customer]"

                For Each pFld In aspParams
                    If Not pFld.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pFld.ParameterName)
                    End If

                    alWhere.Add("[" & pFld.ParameterName.Trim("@"c) & "] = " & pFld.ParameterName)
                Next
                ' As in the other overloads, no parameters means no WHERE clause, so every row in
                ' Customer is deleted within the transaction.
                If alWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(alWhere.ToArray, " AND ")
                End If

                Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    scCmd.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Delete: Error deleting data from table ""Customer"": " & _
                                               ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "   Table Manipulation Methods"

    ''' <summary>
    ''' Searches rows already loaded in dtTable and returns the first row that matches all
    ''' parameters, or Nothing if no row matches. Each parameter becomes a DataColumn filter
    ''' expression rather than SQL, so values are written into the filter text instead of being
    ''' bound.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable( _
                    ByVal dtTable As clsDbCustomer.clsDtCustomer, _
                    ByVal ParamArray aspParams As SqlParameter() _
                    ) As clsDbCustomer.clsDrCustomer

        Using objTrace As New modPerformance.TraceObject
            ' Each entry is one "column = literal" condition; they are joined with AND before the
            ' Select call.
            Dim aryWhere As New List(Of String)
            Try
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If

                    ' Strings are quoted with embedded single quotes doubled, so the value A'B
                    ' becomes fldCustomerName = 'A''B'. The match is exact equality, not LIKE,
                    ' with case handling set by the table's CaseSensitive setting.
                    If TypeOf p.Value Is String Then
                        aryWhere.Add(p.ParameterName.Substring(1) & " = '" & CStr(p.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf p.Value Is Boolean Then
                        ' CStr(True) gives "True", which the DataTable expression parser reads as
                        ' a boolean literal.
                        aryWhere.Add(p.ParameterName.Substring(1) & " = " & CStr(CBool(p.Value)))
                    ElseIf TypeOf p.Value Is Date Then
                        ' Dates are written between '#' delimiters in the invariant MM/dd/yyyy
                        ' format, so the current culture cannot reorder day and month; the seven
                        ' fractional-second digits keep full tick precision, so an exact equality
                        ' can still match.
                        aryWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, p.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", p.Value))
                    ElseIf IsNumeric(p.Value) Then
                        ' Number formatting uses the invariant culture, so 12.5 is written as
                        ' "fldCustomerPoints = 12.5" even where the current culture uses a comma
                        ' as the decimal separator.
                        aryWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, p.ParameterName.Substring(1) & " = {0}", p.Value))
                    ElseIf TypeOf p.Value Is Guid Then
                        ' A Guid is written as its standard string form inside single quotes.
                        aryWhere.Add(p.ParameterName.Substring(1) & " = '" & p.Value.ToString & "'")
                    Else
                        ' Any other value type is refused, including DBNull.Value, which is not
                        ' numeric. A value of Nothing fails on GetType with a
                        ' NullReferenceException instead, which the general catch below wraps.
                        Throw New ApplicationException("Cannot select by data type '" & p.Value.GetType.ToString & "' on field [" & p.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' Column names are used without brackets, so each parameter name after '@' must be
                ' a plain column name of dtTable. With no parameters, the filter is empty and
                ' Select returns every row, so the table's first row comes back. DirectCast
                ' succeeds only if the array Select returns is typed as clsDrCustomer().
                Dim drResults() As clsDbCustomer.clsDrCustomer = DirectCast(dtTable.Select(String.Join(" AND ", aryWhere.ToArray)), clsDbCustomer.clsDrCustomer())
                ' Select returns an empty array when nothing matches; when several rows match,
                ' only the first in Select's default order is returned.
                If drResults Is Nothing OrElse drResults.Length = 0 Then
                    Return Nothing
                Else
                    Return drResults(0)
                End If

            Catch ex As Threading.ThreadAbortException
                ' A thread abort passes through here without a trace entry and without being
                ' wrapped.
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Filter syntax errors, cast failures and refused data types all reach the caller
                ' as ApplicationException, with the original as the inner exception.
                Throw New ApplicationException("clsDbCustomer.LookupDataRowFromTable: Error filtering data in table ""Customer"": " & _
                    ex.Message, ex)
            End Try
        End Using
    End Function


#End Region

End Class
