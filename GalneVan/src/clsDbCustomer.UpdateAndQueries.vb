' Reads and updates rows of the Customer table through ADO.NET and returns them as clsDrCustomer
' rows or clsDtCustomer tables. Updates run on a connection and transaction that the caller
' supplies. They either write every column from a row or write only the columns named by
' caller-built SqlParameter objects. Reads open their own connection from g_strConnectionString
' and turn parameter names into a WHERE clause joined with AND, using LIKE for string values in
' one variant and adding an ORDER BY clause checked against g_strOrderByListPattern in another.
' Each method runs inside a modPerformance.TraceObject and hands it any exception; thread aborts
' are rethrown unchanged and other errors are wrapped in an ApplicationException.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbCustomer
#Region "Constants"

#End Region

#Region "CRUD Methods"

    ''' <summary>
    ''' Updates a record into the Customer table.
    ''' </summary>
    ''' <param name="scConnection">A SqlConnection object.</param>
    ''' <param name="stTransaction">A SqlTransaction object.</param>
    ''' <param name="drRow">The clsDrCustomer with information to update.</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrCustomer)

        ' The trace object is created before the Try and disposed after it, so its lifetime covers
        ' the whole call. That includes the failure path, where the exception is passed to it
        ' before being rethrown.
        Using _TraceObject As New modPerformance.TraceObject()

            Try
                ' Every column in this file's SELECT lists except fldCustomerID is rewritten, so a
                ' field the caller left untouched in drRow is written back with its current value.
                ' fldCustomerID only selects the row.
                Dim sql As String = "UPDATE [Customer]" _
                                  & " SET [fldCustomerCode] = @fldCustomerCode," _
                                  & " [fldCustomerName] = @fldCustomerName," _
                                  & " [fldCustomerAddress] = @fldCustomerAddress," _
                                  & " [fldCustomerCity] = @fldCustomerCity," _
                                  & " [fldCustomerState] = @fldCustomerState," _
                                  & " [fldCustomerPostcode] = @fldCustomerPostcode," _
                                  & " [fldCustomerTel] = @fldCustomerTel," _
                                  & " [fldCustomerFax] = @fldCustomerFax," _
                                  & " [fldCustomerEmail] = @fldCustomerEmail," _
                                  & " [fldCustomerWeb] = @fldCustomerWeb," _
                                  & " [fldCustomerABN] = @fldCustomerABN," _
                                  & " [fldCustomerContact1] = @fldCustomerContact1," _
                                  & " [fldCustomerContact2] = @fldCustomerContact2," _
                                  & " [fldCustomerActive] = @fldCustomerActive," _
                                  & " [fldCustomerPoints] = @fldCustomerPoints," _
                                  & " [IsPosCustomer] = @IsPosCustomer," _
                                  & " [PosDiscountTypeID] = @PosDiscountTypeID," _
                                  & " [PosDiscountReasonID] = @PosDiscountReasonID" _
                                  & " WHERE [fldCustomerID] = @fldCustomerID"
                ' The command joins the caller's connection and transaction. The connection must
                ' already be open, and committing or rolling back is left to the caller.
                Using scCommand As New SqlCommand(sql, scConnection, stTransaction)

                    ' CommandTimeout is in seconds, so the statement may run for up to a minute
                    ' before the client gives up.
                    scCommand.CommandTimeout = 60
                    ' Values are read from drRow by the column-name constants, so a DBNull field
                    ' is sent as NULL. The explicit SqlDbType fixes the server type instead of
                    ' letting ADO.NET infer it from the value.
                    scCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerID)
                    scCommand.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerCode)
                    scCommand.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerName)
                    scCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerAddress)
                    scCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerCity)
                    scCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerState)
                    scCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerPostcode)
                    scCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerTel)
                    scCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerFax)
                    scCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerEmail)
                    scCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerWeb)
                    scCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerABN)
                    scCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerContact1)
                    scCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerContact2)
                    scCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = drRow(FieldNamefldCustomerActive)
                    scCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerPoints)
                    scCommand.Parameters.Add("@IsPosCustomer", SqlDbType.Bit).Value = drRow(FieldNameIsPosCustomer)
                    scCommand.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt).Value = drRow(FieldNamePosDiscountTypeID)
                    scCommand.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt).Value = drRow(FieldNamePosDiscountReasonID)

                    ' The affected-row count is ignored, so an fldCustomerID that matches no row
                    ' finishes without an error and without any change.
                    scCommand.ExecuteNonQuery()

                End Using

            Catch ex As Threading.ThreadAbortException
                ' A thread abort is rethrown as it is, so it never turns into the
                ' ApplicationException below.
                _TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                _TraceObject.Exception(ex)
                ' Any other error, including ones thrown on purpose inside the Try, becomes an
                ' ApplicationException. Its message has the method name prefixed, and the original
                ' is kept as InnerException.
                Throw New ApplicationException("clsDbCustomer.Update: Error updating record in table ""Customer"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Updates a record into the Customer table.
    ''' </summary>
    ''' <param name="scConnection">A SqlConnection object.</param>
    ''' <param name="stTransaction">A SqlTransaction object.</param>
    ''' <param name="lngfldCustomerID">The fldCustomerID value for the record to update.</param>
    ''' <param name="aspParams">An array of SqlParameter objects containing the columns/values to update.</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldCustomerID As Int64, ByVal ParamArray aspParams() As SqlParameter)

        Using _TraceObject As New modPerformance.TraceObject()

            Dim sql As String
            ' Collects one "[column] = @column" entry per caller parameter, to be joined into the
            ' SET list.
            Dim asSetFields As New List(Of String)

            Try
                ' Each parameter name serves as both the column name and the placeholder:
                ' "@fldCustomerName" yields "[fldCustomerName] = @fldCustomerName". Because names
                ' are spliced into the SQL text, they must be real Customer column names.
                For Each spParam As SqlParameter In aspParams
                    ' A name without the leading "@" stops the update here. Since this throw sits
                    ' inside the Try, the caller receives it wrapped once more by the general
                    ' catch below.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    asSetFields.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next

                ' With two parameters the statement becomes "UPDATE [Customer] SET
                ' [fldCustomerName] = @fldCustomerName, [fldCustomerTel] = @fldCustomerTel WHERE
                ' [fldCustomerID] = @fldCustomerID". With no parameters the SET list is empty, SQL
                ' Server rejects the statement, and the error comes back wrapped.
                sql = "UPDATE [Customer]" _
                    & " SET " & String.Join(", ", asSetFields.ToArray()) _
                    & " WHERE [fldCustomerID] = @fldCustomerID"
                Using scCommand As New SqlCommand(sql, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60
                    ' The key comes from lngfldCustomerID as a BigInt and is added ahead of the
                    ' caller's parameters.
                    scCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
                    ' The caller's own SqlParameter objects are attached rather than copies, and
                    ' ADO.NET lets a parameter belong to only one collection at a time.
                    scCommand.Parameters.AddRange(aspParams)

                    scCommand.ExecuteNonQuery()

                End Using

            Catch ex As Threading.ThreadAbortException
                _TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                _TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Update: Error updating record in table ""Customer"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Creates a new clsDrCustomer object. Not populated with data.
    ''' </summary>
    ''' <returns>New clsDrCustomer object.</returns>
    Friend Shared Function GetDataRow() As clsDrCustomer
        Using _TraceObject As New modPerformance.TraceObject()
            Dim drRow As clsDrCustomer = Nothing

            Try
                ' The query returns no rows. The result is a new row of a clsDtCustomer that
                ' holds no data from Customer.
                Dim sql As String = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer] WHERE 1 = 0"
                ' Reads open their own connection from g_strConnectionString and take no
                ' transaction parameter, unlike the two Update overloads.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(sql, scConnection)
                        scCommand.CommandTimeout = 60

                        Using daAdapter As New SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtCustomer()
                                ' Because of the WHERE 1 = 0 condition, Fill brings back the
                                ' result-set shape but no rows, so the typed table stays empty.
                                daAdapter.Fill((CType(dtTable, DataTable)))

                                ' NewRow gives a row with the table's columns and their defaults
                                ' but does not add it to Rows, so the row is returned detached for
                                ' the caller to fill.
                                drRow = CType(dtTable.NewRow(), clsDrCustomer)
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                _TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                _TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.GetDataRow: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try

            ' The return sits after End Try but inside the trace Using, so the trace object is
            ' disposed after the result is set.
            Return drRow
        End Using

    End Function

    ''' <summary>
    ''' Returns a single clsDrCustomer object.
    ''' </summary>
    ''' <param name="aspParams">A list of SqlParameter objects to use in the WHERE cluase.</param>
    ''' <returns>The clsDrCustomer.</returns>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrCustomer
        Using _TraceObject As New modPerformance.TraceObject()
            Dim drRow As clsDrCustomer = Nothing

            Try
                Dim sql As String
                Dim asWhereFields As New List(Of String)

                sql = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"
                ' Each parameter adds one equality test named after it: "@fldCustomerCode" yields
                ' "[fldCustomerCode] = @fldCustomerCode". Trim strips "@" from both ends of the
                ' name.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    asWhereFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With an empty array no WHERE is added and the whole table is queried. A plain
                ' GetDataRow() call binds to the parameterless overload above, so this path needs
                ' an explicitly empty array. A DBNull value produces "= NULL", which matches no
                ' row under SQL Server's default ANSI_NULLS setting.
                If asWhereFields.Count > 0 Then
                    sql &= " WHERE " & Join(asWhereFields.ToArray(), " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(sql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The parameter objects that named the columns now also supply the values,
                        ' so each test's column and value come from the same object.
                        scCommand.Parameters.AddRange(aspParams)

                        Using daAdapter As New SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtCustomer()
                                daAdapter.Fill((CType(dtTable, DataTable)))

                                ' Only the first row is returned even when several match, and with
                                ' no SQL ORDER BY which row comes first is not fixed. No match
                                ' leaves drRow as Nothing, so callers must check for Nothing.
                                If dtTable.Rows.Count > 0 Then
                                    drRow = CType(dtTable.Rows(0), clsDrCustomer)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                _TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                _TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.GetDataRow: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try

            Return drRow
        End Using

    End Function

    ''' <summary>
    ''' Returns a single clsDrCustomer object. Where fields are strings an SQL LIKE operator is used.
    ''' </summary>
    ''' <param name="aspParams">A list of SqlParameter objects to use in the WHERE cluase.</param>
    ''' <returns>The clsDrCustomer.</returns>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDrCustomer
        Using _TraceObject As New modPerformance.TraceObject()
            Dim drRow As clsDrCustomer = Nothing

            Try
                Dim sql As String
                Dim asWhereFields As New List(Of String)

                sql = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Only values whose runtime type is String get LIKE, and the caller supplies
                    ' any wildcards. For example, "Sm%" for @fldCustomerName matches names
                    ' starting with "Sm". Numbers, Booleans and DBNull keep the "=" test.
                    If TypeOf spParam.Value Is String Then
                        asWhereFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        asWhereFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If asWhereFields.Count > 0 Then
                    ' Conditions are joined with AND, so each added parameter narrows the match
                    ' further.
                    sql &= " WHERE " & Join(asWhereFields.ToArray(), " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(sql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        Using daAdapter As New SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtCustomer()
                                daAdapter.Fill((CType(dtTable, DataTable)))

                                If dtTable.Rows.Count > 0 Then
                                    ' As in GetDataRow, only the first returned row comes back,
                                    ' and Nothing comes back when no row matches the LIKE and
                                    ' equality tests.
                                    drRow = CType(dtTable.Rows(0), clsDrCustomer)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                _TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                _TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.GetDataRow: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try

            Return drRow
        End Using

    End Function

    ''' <summary>
    ''' Returns a single clsDrCustomer object.
    ''' </summary>
    ''' <param name="lngfldCustomerID">The value to search for in fldCustomerID.</param>
    ''' <returns>The clsDrCustomer.</returns>
    Friend Shared Function GetDataRow(ByVal lngfldCustomerID As Int64) As clsDrCustomer
        Using _TraceObject As New modPerformance.TraceObject()
            Dim drRow As clsDrCustomer = Nothing

            Try
                Dim sql As String = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer] WHERE [fldCustomerID] = @fldCustomerID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(sql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers BigInt from the Int64 argument, the same type the
                        ' Update overloads declare for this column.
                        scCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)

                        Using daAdapter As New SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtCustomer()
                                daAdapter.Fill((CType(dtTable, DataTable)))

                                ' An ID with no matching row gives Nothing rather than an
                                ' exception.
                                If dtTable.Rows.Count > 0 Then
                                    drRow = CType(dtTable.Rows(0), clsDrCustomer)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                _TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                _TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.GetDataRow: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try

            Return drRow
        End Using

    End Function

    ''' <summary>
    ''' Creates a new clsDtCustomer object populated with all data from Customer.
    ''' </summary>
    ''' <returns>A populated clsDtCustomer object.</returns>
    Friend Shared Function GetDataTable() As clsDtCustomer
        Using _TraceObject As New modPerformance.TraceObject()
            Dim dtTable As clsDtCustomer

            Try
                ' With no WHERE or ORDER BY, every row is loaded into memory in whatever order the
                ' server returns.
                Dim sql As String = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(sql, scConnection)
                        scCommand.CommandTimeout = 60

                        Using daAdapter As New SqlDataAdapter(scCommand)
                            ' The table is created here and not disposed, because it is the return
                            ' value and belongs to the caller. In the GetDataRow overloads, by
                            ' contrast, the table sits in a Using block.
                            dtTable = New clsDtCustomer()
                            daAdapter.Fill(CType(dtTable, DataTable))
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                _TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                _TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.GetDataTable: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try

            Return dtTable
        End Using

    End Function

    ''' <summary>
    ''' Creates a new clsDtCustomer object populated with all data from Customer.
    ''' </summary>
    ''' <param name="strOrderBy">A string to use as the criteria in the ORDER BY clause.</param>
    ''' <returns>A populated clsDtCustomer object.</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtCustomer
        Using _TraceObject As New modPerformance.TraceObject()
            Dim dtTable As clsDtCustomer

            Try
                ' If(strOrderBy, String.Empty) keeps Regex.IsMatch from throwing on Nothing. The
                ' clause is spliced into the SQL text, so only text matching
                ' g_strOrderByListPattern gets through. A mismatch is thrown here and then wrapped
                ' by the general catch.
                If Not Regex.IsMatch(If(strOrderBy, String.Empty), g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                ' SQL Server needs an expression after ORDER BY, so an empty or null strOrderBy
                ' becomes "(SELECT NULL)". That keeps the statement valid but imposes no order.
                ' The fallback only applies if the pattern above accepts an empty string.
                Dim sql As String = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(sql, scConnection)
                        scCommand.CommandTimeout = 60

                        Using daAdapter As New SqlDataAdapter(scCommand)
                            ' The filled table is handed to the caller and not disposed here.
                            dtTable = New clsDtCustomer()
                            daAdapter.Fill(CType(dtTable, DataTable))
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                _TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                _TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.GetDataTable: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try

            Return dtTable
        End Using

    End Function

    ''' <summary>
    ''' Creates a new clsDtCustomer object populated with data from Customer.
    ''' </summary>
    ''' <param name="aspParams">A list of SqlParameter objects to use in the WHERE cluase.</param>
    ''' <returns>A populated clsDtCustomer object.</returns>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDtCustomer
        Using _TraceObject As New modPerformance.TraceObject()
            Dim dtTable As clsDtCustomer

            Try
                Dim sql As String
                Dim asWhereFields As New List(Of String)

                sql = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"
                ' The WHERE clause is built the same way as in GetDataRow, but every matching row
                ' is kept rather than only the first.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    asWhereFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With an empty array the whole table is returned, the same as GetDataTable(). A
                ' call with no arguments binds to that overload instead.
                If asWhereFields.Count > 0 Then
                    sql &= " WHERE " & Join(asWhereFields.ToArray(), " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(sql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The values of the WHERE tests come from the same parameter objects whose
                        ' names built them.
                        scCommand.Parameters.AddRange(aspParams)

                        Using daAdapter As New SqlDataAdapter(scCommand)
                            dtTable = New clsDtCustomer()
                            daAdapter.Fill(CType(dtTable, DataTable))
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                _TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                _TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.GetDataTable: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try

            Return dtTable
        End Using

    End Function

    ''' <summary>
    ''' Creates a new clsDtCustomer object populated with data from Customer.
    ''' </summary>
    ''' <param name="strOrderBy">A string to use as the criteria in the ORDER BY clause.</param>
    ''' <param name="aspParams">A list of SqlParameter objects to use in the WHERE cluase.</param>
    ''' <returns>A populated clsDtCustomer object.</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtCustomer
        Using _TraceObject As New modPerformance.TraceObject()
            Dim dtTable As clsDtCustomer

            Try
                Dim sql As String
                Dim asWhereFields As New List(Of String)

                sql = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    asWhereFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' The WHERE clause is added before ORDER BY, as SQL syntax requires.
                If asWhereFields.Count > 0 Then
                    sql &= " WHERE " & Join(asWhereFields.ToArray(), " AND ")
                End If
                ' The check comes after the WHERE clause is built but before any connection opens,
                ' so a rejected clause costs no round trip. If the pattern accepts
                ' "[fldCustomerName] DESC", then passing it with @fldCustomerActive yields "...
                ' FROM [Customer] WHERE [fldCustomerActive] = @fldCustomerActive ORDER BY
                ' [fldCustomerName] DESC".
                If Not Regex.IsMatch(If(strOrderBy, String.Empty), g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                sql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(sql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The parameters feed only the WHERE tests; the ORDER BY text is part of
                        ' the SQL itself.
                        scCommand.Parameters.AddRange(aspParams)

                        Using daAdapter As New SqlDataAdapter(scCommand)
                            dtTable = New clsDtCustomer()
                            ' As in the other table readers, the new table passes to the caller
                            ' undisposed.
                            daAdapter.Fill(CType(dtTable, DataTable))
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                _TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                _TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.GetDataTable: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try

            Return dtTable
        End Using

    End Function
#End Region

End Class
