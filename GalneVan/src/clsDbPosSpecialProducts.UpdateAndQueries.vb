' Reads and updates rows of the PosSpecialProducts SQL Server table, whose columns are an ID, a
' special ID, a product code and a quantity, and returns typed clsDtPosSpecialProducts tables and
' clsDrPosSpecialProducts rows. Both Update overloads run on a connection and transaction the
' caller supplies, and they leave them open. Each query method opens and closes its own connection
' from g_strConnectionString. The ParamArray overloads turn each parameter name, minus its '@',
' into a column name for the SET list or the WHERE clause. Every method runs inside a
' modPerformance.TraceObject and reports failures to it before rethrowing them, wrapping all but
' thread aborts in an ApplicationException.
Imports System.Data
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosSpecialProducts

    ''' <summary>
    ''' Column names double as the SQL parameter names without their leading '@'. Update(drRow)
    ''' reads the row by these names, and callers of the ParamArray overloads can form a parameter
    ''' name as "@" &amp; one of these constants.
    ''' </summary>
    Public Const FieldNameSpecialProductID As String = "SpecialProductID"
    Public Const FieldNameSpecialProductProductCode As String = "SpecialProductProductCode"
    Public Const FieldNameSpecialProductQuantity As String = "SpecialProductQuantity"
    Public Const FieldNameSpecialProductSpecialID As String = "SpecialProductSpecialID"

    ''' <summary>
    ''' Updates record in PosSpecialProducts table.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPosSpecialProducts)
        ' The trace object spans the whole call, so it is disposed after a rethrow as well as
        ' after a normal return.
        Using objTrace As New modPerformance.TraceObject
            Try
                ' Build SQL query
                Dim strSql As String =
                    "UPDATE [PosSpecialProducts] " &
                        "SET [SpecialProductSpecialID] = @SpecialProductSpecialID, " &
                            "[SpecialProductProductCode] = @SpecialProductProductCode, " &
                            "[SpecialProductQuantity] = @SpecialProductQuantity " &
                        "WHERE [SpecialProductID] = @SpecialProductID"
                ' Execute query
                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    ' The command joins the caller's transaction, so this update commits or rolls
                    ' back with the rest of the caller's work. The connection must already be
                    ' open, and the transaction must belong to it. The 60-second timeout replaces
                    ' the SqlCommand default of 30 and is used by every method here.
                    cmCommand.CommandTimeout = 60
                    ' Each value is read from the row by column name and sent with an explicit SQL
                    ' type rather than an inferred one. A DBNull in the row is sent as SQL NULL.
                    cmCommand.Parameters.Add("@SpecialProductID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameSpecialProductID)
                    cmCommand.Parameters.Add("@SpecialProductSpecialID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameSpecialProductSpecialID)
                    cmCommand.Parameters.Add("@SpecialProductProductCode", SqlDbType.VarChar).Value = drRow(FieldNameSpecialProductProductCode)
                    cmCommand.Parameters.Add("@SpecialProductQuantity", SqlDbType.Decimal).Value = drRow(FieldNameSpecialProductQuantity)
                    ' The affected-row count is discarded, so an ID that matches no row completes
                    ' without error.
                    cmCommand.ExecuteNonQuery()
                End Using
                ' Done
                Return
            Catch ex As System.Threading.ThreadAbortException
                ' A ThreadAbortException is logged and rethrown unchanged rather than wrapped, so
                ' callers still see its own type.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Any other failure, including errors raised by the server, is logged and replaced
                ' by an ApplicationException. Its message prefixes the method and table name, and
                ' its inner exception keeps the original.
                Throw New ApplicationException("clsDbPosSpecialProducts.Update: Error updating record in table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Updates record in PosSpecialProducts table.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidSpecialProductID As Guid, ByVal ParamArray aspParams() As SqlParameter)
        ' Sets only the columns named by aspParams on the row whose ID is guidSpecialProductID. As
        ' in the other overload, the caller opens the connection and owns the transaction.
        Using objTrace As New modPerformance.TraceObject
            ' Build SQL query
            Dim strSql As String
            ' lstCommands collects one "[column] = @name" assignment per parameter, in the order
            ' given.
            Dim lstCommands As New List(Of String)()
            Try
                For Each spParam As SqlParameter In aspParams
                    ' The check runs inside Try, so a bad name reaches the caller as an
                    ' ApplicationException wrapped in a second one by the catch below.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' TrimStart removes only leading '@' characters, so "@SpecialProductQuantity"
                    ' becomes "[SpecialProductQuantity] = @SpecialProductQuantity". The name must
                    ' match a column. It must also not be @SpecialProductID, since that name is
                    ' added separately for the WHERE clause.
                    lstCommands.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Two parameters give "UPDATE [PosSpecialProducts] SET [SpecialProductSpecialID] =
                ' @SpecialProductSpecialID, [SpecialProductQuantity] = @SpecialProductQuantity
                ' WHERE [SpecialProductID] = @SpecialProductID". With an empty aspParams the SET
                ' list is empty, the server rejects the statement, and the error surfaces as the
                ' wrapped ApplicationException.
                strSql = "UPDATE [PosSpecialProducts] SET " & String.Join(", ", lstCommands.ToArray()) & " WHERE [SpecialProductID] = @SpecialProductID"
                ' Execute query
                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    ' The key is typed UniqueIdentifier to match the column compared in the WHERE
                    ' clause.
                    cmCommand.Parameters.Add("@SpecialProductID", SqlDbType.UniqueIdentifier).Value = guidSpecialProductID
                    ' AddRange attaches the caller's own SqlParameter objects to this command. A
                    ' SqlParameter can belong to only one parameter collection, so each call needs
                    ' fresh parameter objects.
                    cmCommand.Parameters.AddRange(aspParams)
                    ' As in the row-based overload, nothing checks that a row matched the ID.
                    cmCommand.ExecuteNonQuery()
                End Using
                ' Done
                Return
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.Update: Error updating record in table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Gets first record from PosSpecialProducts table.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrPosSpecialProducts
        ' Returns one row of the unfiltered table, or Nothing when the table is empty. With no
        ' ORDER BY, the server decides which row comes first.
        Using objTrace As New modPerformance.TraceObject
            Dim drRow As clsDrPosSpecialProducts = Nothing
            Try
                ' Build SQL query
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"
                ' Execute query
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The query runs on its own connection, so it takes no part in any
                    ' SqlTransaction passed to Update by the same caller.
                    scConnection.Open()
                    Using cmCommand As New SqlCommand(strSql, scConnection)
                        cmCommand.CommandTimeout = 60
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            Using dtTable As New clsDtPosSpecialProducts()
                                ' Fill loads every row the query returns before the first one is
                                ' picked, so a large table is read in full for a single row.
                                daAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    ' The cast relies on clsDtPosSpecialProducts producing rows of
                                    ' type clsDrPosSpecialProducts.
                                    drRow = DirectCast(dtTable.Rows(0), clsDrPosSpecialProducts)
                                End If
                            End Using
                        End Using
                    End Using
                    ' Close is explicit, and the Using block still disposes the connection if an
                    ' exception skips this line.
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataRow: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            ' Done
            Return drRow
        End Using
    End Function

    ''' <summary>
    ''' Gets first matching record from PosSpecialProducts table.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrPosSpecialProducts
        ' Filters with one equality test per parameter, joined with AND, and returns the first
        ' matching row or Nothing.
        Using objTrace As New modPerformance.TraceObject
            Dim drRow As clsDrPosSpecialProducts = Nothing
            Try
                ' Build SQL query
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)()
                strSql = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim strips '@' from both ends of the name. For "@SpecialProductProductCode"
                    ' the clause is "[SpecialProductProductCode] = @SpecialProductProductCode".
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    ' With no parameters no WHERE clause is added, and the result equals
                    ' GetDataRow(). Two parameters give "WHERE [SpecialProductSpecialID] =
                    ' @SpecialProductSpecialID AND [SpecialProductQuantity] =
                    ' @SpecialProductQuantity". A parameter whose value is DBNull produces "=
                    ' NULL", which matches no rows under SQL Server's default ANSI_NULLS setting.
                    strSql = strSql & " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                ' Execute query
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmCommand As New SqlCommand(strSql, scConnection)
                        cmCommand.CommandTimeout = 60
                        ' The parameter objects named in the WHERE text are bound here, so each
                        ' must be a fresh SqlParameter, as in Update.
                        cmCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            Using dtTable As New clsDtPosSpecialProducts()
                                daAdapter.Fill(dtTable)
                                ' An empty result leaves drRow as Nothing, and callers must test
                                ' for that.
                                If dtTable.Rows.Count > 0 Then
                                    drRow = DirectCast(dtTable.Rows(0), clsDrPosSpecialProducts)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataRow: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            ' Done
            Return drRow
        End Using
    End Function

    ''' <summary>
    ''' Gets first matching record from PosSpecialProducts table, matching string values with LIKE.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDrPosSpecialProducts
        ' Works like GetDataRow(aspParams), except that a parameter whose Value is a String is
        ' compared with LIKE. The caller therefore puts any '%' or '_' wildcards inside the value
        ' itself.
        Using objTrace As New modPerformance.TraceObject
            Dim drRow As clsDrPosSpecialProducts = Nothing
            Try
                ' Build SQL query
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)()
                strSql = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The test looks at the runtime type of Value, not the declared SqlDbType. A
                    ' DBNull or unset (Nothing) value therefore takes the equality branch.
                    If TypeOf spParam.Value Is String Then
                        ' For example, @SpecialProductProductCode with value "AB%" gives
                        ' "[SpecialProductProductCode] LIKE @SpecialProductProductCode" and
                        ' matches codes that begin with AB.
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                ' Execute query
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmCommand As New SqlCommand(strSql, scConnection)
                        cmCommand.CommandTimeout = 60
                        cmCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            Using dtTable As New clsDtPosSpecialProducts()
                                daAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    drRow = DirectCast(dtTable.Rows(0), clsDrPosSpecialProducts)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataRow: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            ' Done
            Return drRow
        End Using
    End Function

    ''' <summary>
    ''' Gets record by ID from PosSpecialProducts table.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal guidSpecialProductID As Guid) As clsDrPosSpecialProducts
        ' Looks up the row whose SpecialProductID equals the given Guid and returns Nothing when
        ' no such row exists.
        Using objTrace As New modPerformance.TraceObject
            Dim drRow As clsDrPosSpecialProducts = Nothing
            Try
                ' Build SQL query
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts] WHERE [SpecialProductID] = @SpecialProductID"
                ' Execute query
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmCommand As New SqlCommand(strSql, scConnection)
                        cmCommand.CommandTimeout = 60
                        ' AddWithValue infers UniqueIdentifier from the Guid argument, which
                        ' matches the explicit type used in Update.
                        cmCommand.Parameters.AddWithValue("@SpecialProductID", guidSpecialProductID)
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            Using dtTable As New clsDtPosSpecialProducts()
                                daAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    drRow = DirectCast(dtTable.Rows(0), clsDrPosSpecialProducts)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataRow: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            ' Done
            Return drRow
        End Using
    End Function

    ''' <summary>
    ''' Gets all records from PosSpecialProducts table.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtPosSpecialProducts
        ' Returns every row. When the table has no rows the result is an empty
        ' clsDtPosSpecialProducts, not Nothing.
        Using objTrace As New modPerformance.TraceObject
            Dim dtTable As clsDtPosSpecialProducts
            Try
                ' Build SQL query
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"
                ' Execute query
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmCommand As New SqlCommand(strSql, scConnection)
                        cmCommand.CommandTimeout = 60
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            ' The table is created outside any Using block, so it outlives the
                            ' call and the caller owns it. It is assigned only here, but the
                            ' catches always rethrow, so the Return never sees it unassigned.
                            dtTable = New clsDtPosSpecialProducts()
                            daAdapter.Fill(dtTable)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataTable: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            ' Done
            Return dtTable
        End Using
    End Function

    ''' <summary>
    ''' Gets all records from PosSpecialProducts table, sorted.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtPosSpecialProducts
        ' Returns the same rows as GetDataTable(), with strOrderBy appended verbatim as the ORDER
        ' BY list, for example "[SpecialProductQuantity] DESC".
        Using objTrace As New modPerformance.TraceObject
            Dim dtTable As clsDtPosSpecialProducts
            ' When strOrderBy is Nothing or empty, "(SELECT NULL)" keeps the ORDER BY clause valid
            ' while imposing no particular order, since T-SQL rejects an ORDER BY with no
            ' expression.
            Try
                ' Build SQL query
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' Execute query
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmCommand As New SqlCommand(strSql, scConnection)
                        cmCommand.CommandTimeout = 60
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            dtTable = New clsDtPosSpecialProducts()
                            daAdapter.Fill(dtTable)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataTable: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            ' Done
            Return dtTable
        End Using
    End Function

    ''' <summary>
    ''' Gets matching records from PosSpecialProducts table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSpecialProducts
        ' Returns every row that meets all the equality filters. With no parameters it returns the
        ' whole table, as GetDataTable() does.
        Using objTrace As New modPerformance.TraceObject
            Dim dtTable As clsDtPosSpecialProducts
            Try
                ' Build SQL query
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)()
                strSql = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Column names come from the parameter names exactly as in
                    ' GetDataRow(aspParams), so a misspelled name fails on the server and surfaces
                    ' as the wrapped ApplicationException.
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                ' Execute query
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmCommand As New SqlCommand(strSql, scConnection)
                        cmCommand.CommandTimeout = 60
                        ' Binding the caller's parameter objects here ties them to this command,
                        ' so they cannot be reused in a later call.
                        cmCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            dtTable = New clsDtPosSpecialProducts()
                            daAdapter.Fill(dtTable)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataTable: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            ' Done
            Return dtTable
        End Using
    End Function

    ''' <summary>
    ''' Gets matching records from PosSpecialProducts table, sorted.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSpecialProducts
        ' Combines the equality filters of GetDataTable(aspParams) with the ordering rule of
        ' GetDataTableSort(strOrderBy).
        Using objTrace As New modPerformance.TraceObject
            Dim dtTable As clsDtPosSpecialProducts
            Try
                ' Build SQL query
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)()
                strSql = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                ' ORDER BY is appended after WHERE because T-SQL requires that order. For example,
                ' @SpecialProductSpecialID with strOrderBy "[SpecialProductProductCode]" gives
                ' "... WHERE [SpecialProductSpecialID] = @SpecialProductSpecialID ORDER BY
                ' [SpecialProductProductCode]".
                strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' Execute query
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmCommand As New SqlCommand(strSql, scConnection)
                        cmCommand.CommandTimeout = 60
                        cmCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            dtTable = New clsDtPosSpecialProducts()
                            daAdapter.Fill(dtTable)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataTable: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            ' Done
            Return dtTable
        End Using
    End Function

    ''' <summary>
    ''' Gets matching records from PosSpecialProducts table, matching string values with LIKE.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSpecialProducts
        ' Table form of GetDataRowLike: returns every row that matches, comparing String values
        ' with LIKE and all other values by equality.
        Using objTrace As New modPerformance.TraceObject
            Dim dtTable As clsDtPosSpecialProducts
            Try
                ' Build SQL query
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)()
                strSql = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' For a String code "%X" and a Decimal quantity 2, the filter reads
                    ' "[SpecialProductProductCode] LIKE @SpecialProductProductCode AND
                    ' [SpecialProductQuantity] = @SpecialProductQuantity", selecting codes that
                    ' end in X with quantity 2.
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                ' Execute query
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmCommand As New SqlCommand(strSql, scConnection)
                        cmCommand.CommandTimeout = 60
                        cmCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            dtTable = New clsDtPosSpecialProducts()
                            daAdapter.Fill(dtTable)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataTable: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            ' Done
            Return dtTable
        End Using
    End Function

    ''' <summary>
    ''' Gets matching records from PosSpecialProducts table, matching string values with LIKE, sorted.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSpecialProducts
        ' Applies the LIKE filtering of GetDataTableLike and then the ORDER BY handling of
        ' GetDataTableSort.
        Using objTrace As New modPerformance.TraceObject
            Dim dtTable As clsDtPosSpecialProducts
            Try
                ' Build SQL query
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)()
                strSql = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Each string parameter switches to LIKE on its own, so string and non-string
                    ' filters can be mixed in one call.
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                ' An empty strOrderBy falls back to "(SELECT NULL)", so rows come back in whatever
                ' order the server produces.
                strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' Execute query
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmCommand As New SqlCommand(strSql, scConnection)
                        cmCommand.CommandTimeout = 60
                        cmCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            dtTable = New clsDtPosSpecialProducts()
                            daAdapter.Fill(dtTable)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataTable: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            ' Done
            Return dtTable
        End Using
    End Function

    ''' <summary>
    ''' Gets records by ID from PosSpecialProducts table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal guidSpecialProductID As Guid) As clsDtPosSpecialProducts
        ' Returns the rows whose SpecialProductID equals the Guid as a table. A missing ID gives
        ' an empty table here, whereas GetDataRow(guid) returns Nothing.
        Using objTrace As New modPerformance.TraceObject
            Dim dtTable As clsDtPosSpecialProducts
            Try
                ' Build SQL query
                Dim strSql As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts] WHERE [SpecialProductID] = @SpecialProductID"
                ' Execute query
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmCommand As New SqlCommand(strSql, scConnection)
                        cmCommand.CommandTimeout = 60
                        ' The Guid is bound the same way as in GetDataRow(guid), so both lookups
                        ' compare the key as a UniqueIdentifier.
                        cmCommand.Parameters.AddWithValue("@SpecialProductID", guidSpecialProductID)
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            dtTable = New clsDtPosSpecialProducts()
                            daAdapter.Fill(dtTable)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecialProducts.GetDataTable: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
            End Try
            ' Done
            Return dtTable
        End Using
    End Function

End Class
