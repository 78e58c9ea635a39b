' Writes and reads rows of the SalesShiftPayments table, where each row is picked out by a shift
' ID together with a payment ID. The Update overloads run on a connection the caller has already
' opened, optionally inside the caller's transaction. They set the four value columns either from
' scalars or from a typed row, or set only the columns named by caller-supplied parameters. The
' read methods open and close their own connection from g_strConnectionString, fill a typed
' clsDtSalesShiftPayments table, and return either the whole table or its first row, or Nothing
' when no row matches. Each method runs inside a TraceObject and passes any exception to it. A
' thread abort is then rethrown unchanged, and every other exception is wrapped in an
' ApplicationException that keeps the original as its inner exception.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSalesShiftPayments

    ''' <summary>
    ''' Updates a record in the SalesShiftPayments table
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object</param>
    ''' <param name="lngfldSalesShiftID">Primary Key</param>
    ''' <param name="lngfldPaymentID">Primary Key</param>
    ''' <param name="decfldSalesShiftCountedAmount">Nullable field</param>
    ''' <param name="decfldSalesShiftPaymentCollected">Nullable field</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal lngfldSalesShiftID As Int64, ByVal lngfldPaymentID As Int64, ByVal decfldSalesShiftPaymentAmount As Decimal, ByVal decfldSalesShiftPaymentDiffrence As Decimal, ByVal decfldSalesShiftCountedAmount As Nullable(Of Decimal), ByVal decfldSalesShiftPaymentCollected As Nullable(Of Decimal))
        ' Sets all four value columns of the row whose shift ID and payment ID both match. The
        ' caller owns the connection: it must already be open, and this method neither opens nor
        ' closes it.
        Using objTrace As New TraceObject()
            Try
                ' Both ID columns must match. The affected-row count from ExecuteNonQuery is
                ' discarded, so a pair that matches no row finishes without any error.
                Const strSQL As String = "UPDATE [SalesShiftPayments] SET [fldSalesShiftPaymentAmount] = @fldSalesShiftPaymentAmount, [fldSalesShiftPaymentDiffrence] = @fldSalesShiftPaymentDiffrence, [fldSalesShiftCountedAmount] = @fldSalesShiftCountedAmount, [fldSalesShiftPaymentCollected] = @fldSalesShiftPaymentCollected WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID"

                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    ' CommandTimeout is in seconds, so this allows twice the SqlCommand default of
                    ' 30 and applies to this one statement only.
                    cmCommand.CommandTimeout = 60

                    ' The parameter types are set explicitly as BigInt and Money rather than
                    ' inferred from the values. Money has four decimal places and a limited range,
                    ' so a Decimal outside that range makes execution fail, and that failure
                    ' arrives as the wrapped ApplicationException below.
                    cmCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                    cmCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = lngfldPaymentID
                    cmCommand.Parameters.Add("@fldSalesShiftPaymentAmount", SqlDbType.Money).Value = decfldSalesShiftPaymentAmount
                    cmCommand.Parameters.Add("@fldSalesShiftPaymentDiffrence", SqlDbType.Money).Value = decfldSalesShiftPaymentDiffrence
                    ' A Nullable(Of Decimal) with no value compares as Nothing and is sent as
                    ' DBNull.Value, because a parameter whose Value is left as Nothing counts as
                    ' not supplied and the statement would fail. For example, passing Nothing for
                    ' the counted amount writes NULL, while passing 0D writes 0.
                    If decfldSalesShiftCountedAmount Is Nothing Then
                        cmCommand.Parameters.Add("@fldSalesShiftCountedAmount", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldSalesShiftCountedAmount", SqlDbType.Money).Value = decfldSalesShiftCountedAmount
                    End If
                    ' The collected amount follows the same rule on its own, so either nullable
                    ' column can be cleared while the other is set.
                    If decfldSalesShiftPaymentCollected Is Nothing Then
                        cmCommand.Parameters.Add("@fldSalesShiftPaymentCollected", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldSalesShiftPaymentCollected", SqlDbType.Money).Value = decfldSalesShiftPaymentCollected
                    End If

                    ' Runs the UPDATE on the caller's connection. Any SQL error, timeout or
                    ' closed-connection error is raised here and handled by the catches below.
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch exp As System.Threading.ThreadAbortException
                ' A thread abort is handed to the trace object and rethrown as it is, not wrapped,
                ' so callers still see the abort itself.
                objTrace.Exception(exp)
                Throw
            Catch exp As Exception
                ' Every other failure is handed to the trace object and then replaced by an
                ' ApplicationException. Its message names the table and adds the original message,
                ' and its InnerException keeps the original exception with its stack.
                objTrace.Exception(exp)
                Throw New System.ApplicationException("clsDbSalesShiftPayments.Update: Error updating record in table ""SalesShiftPayments"": " & exp.Message, exp)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Updates a record in the SalesShiftPayments table
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object</param>
    ''' <param name="drRow">clsDbSalesShiftPayments.clsDrSalesShiftPayments data row</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDbSalesShiftPayments.clsDrSalesShiftPayments)
        ' Runs the same statement as the scalar overload, but takes all six values from a typed
        ' row, read through the FieldName column-name constants. This writes the row's values back
        ' to the record that has the row's own key.
        Using objTrace As New TraceObject()
            Try
                Const strSQL As String = "UPDATE [SalesShiftPayments] SET [fldSalesShiftPaymentAmount] = @fldSalesShiftPaymentAmount, [fldSalesShiftPaymentDiffrence] = @fldSalesShiftPaymentDiffrence, [fldSalesShiftCountedAmount] = @fldSalesShiftCountedAmount, [fldSalesShiftPaymentCollected] = @fldSalesShiftPaymentCollected WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID"

                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 60

                    ' Each value is passed exactly as the row's indexer returns it, with no
                    ' Nothing-to-DBNull step like the scalar overload has. The two key values are
                    ' read from the row as well, so the row's key fields decide which record is
                    ' updated.
                    cmCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(clsDbSalesShiftPayments.FieldNamefldSalesShiftID)
                    cmCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = drRow(clsDbSalesShiftPayments.FieldNamefldPaymentID)
                    cmCommand.Parameters.Add("@fldSalesShiftPaymentAmount", SqlDbType.Money).Value = drRow(clsDbSalesShiftPayments.FieldNamefldSalesShiftPaymentAmount)
                    cmCommand.Parameters.Add("@fldSalesShiftPaymentDiffrence", SqlDbType.Money).Value = drRow(clsDbSalesShiftPayments.FieldNamefldSalesShiftPaymentDiffrence)
                    cmCommand.Parameters.Add("@fldSalesShiftCountedAmount", SqlDbType.Money).Value = drRow(clsDbSalesShiftPayments.FieldNamefldSalesShiftCountedAmount)
                    cmCommand.Parameters.Add("@fldSalesShiftPaymentCollected", SqlDbType.Money).Value = drRow(clsDbSalesShiftPayments.FieldNamefldSalesShiftPaymentCollected)

                    ' As in the scalar overload, no check is made that a row was actually changed.
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch exp As System.Threading.ThreadAbortException
                objTrace.Exception(exp)
                Throw
            Catch exp As Exception
                objTrace.Exception(exp)
                Throw New System.ApplicationException("clsDbSalesShiftPayments.Update: Error updating record in table ""SalesShiftPayments"": " & exp.Message, exp)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Updates a record in the SalesShiftPayments table
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object</param>
    ''' <param name="lngfldSalesShiftID">Primary Key</param>
    ''' <param name="lngfldPaymentID">Primary Key</param>
    ''' <param name="aspParams">An array of SqlParameter objects</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal lngfldSalesShiftID As Int64, ByVal lngfldPaymentID As Int64, ByVal ParamArray aspParams() As SqlParameter)
        ' Builds the SET list from the supplied parameters, so only the columns the caller names
        ' are changed. Each parameter's name, minus its leading '@', must be the exact column
        ' name.
        Using objTrace As New TraceObject()
            Dim strSQL As String
            ' Holds one "column = placeholder" fragment for each parameter, in the order the
            ' parameters were passed.
            Dim lstFields As New List(Of String)

            Try
                ' Example: the parameters @fldSalesShiftCountedAmount and
                ' @fldSalesShiftPaymentCollected produce SET [fldSalesShiftCountedAmount] =
                ' @fldSalesShiftCountedAmount, [fldSalesShiftPaymentCollected] =
                ' @fldSalesShiftPaymentCollected.
                For Each spParam As SqlParameter In aspParams
                    ' A name without '@' is rejected before any SQL is built. This check throws
                    ' inside the Try, so its ApplicationException is caught below and wrapped a
                    ' second time.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' TrimStart removes every leading '@' to form the column name in brackets,
                    ' while the untouched parameter name is used as the placeholder.
                    lstFields.Add(String.Format("[{0}] = {1}", spParam.ParameterName.TrimStart(New Char() {"@"c}), spParam.ParameterName))
                Next

                ' The WHERE clause always uses the two key parameters, which are bound below from
                ' the method's arguments rather than from aspParams.
                strSQL = "UPDATE [SalesShiftPayments] SET " & String.Join(", ", lstFields.ToArray) & " WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID"

                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 60

                    ' The keys are bound here under fixed names. The caller's parameters are added
                    ' as they are, so their SqlDbType and value, including DBNull.Value to clear a
                    ' column, come entirely from the caller.
                    cmCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                    cmCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = lngfldPaymentID

                    cmCommand.Parameters.AddRange(aspParams)

                    cmCommand.ExecuteNonQuery()
                End Using
            Catch exp As System.Threading.ThreadAbortException
                objTrace.Exception(exp)
                Throw
            Catch exp As Exception
                objTrace.Exception(exp)
                Throw New System.ApplicationException("clsDbSalesShiftPayments.Update: Error updating record in table ""SalesShiftPayments"": " & exp.Message, exp)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Updates a record in the SalesShiftPayments table
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object</param>
    ''' <param name="stTransaction">A valid SqlTransaction object</param>
    ''' <param name="lngfldSalesShiftID">Primary Key</param>
    ''' <param name="lngfldPaymentID">Primary Key</param>
    ''' <param name="decfldSalesShiftCountedAmount">Nullable field</param>
    ''' <param name="decfldSalesShiftPaymentCollected">Nullable field</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldSalesShiftID As Int64, ByVal lngfldPaymentID As Int64, ByVal decfldSalesShiftPaymentAmount As Decimal, ByVal decfldSalesShiftPaymentDiffrence As Decimal, ByVal decfldSalesShiftCountedAmount As Nullable(Of Decimal), ByVal decfldSalesShiftPaymentCollected As Nullable(Of Decimal))
        ' Works like the first scalar overload, except that the command is enlisted in
        ' stTransaction, so the change commits or rolls back together with the caller's other work
        ' on that connection.
        Using objTrace As New TraceObject()
            Try
                Const strSQL As String = "UPDATE [SalesShiftPayments] SET [fldSalesShiftPaymentAmount] = @fldSalesShiftPaymentAmount, [fldSalesShiftPaymentDiffrence] = @fldSalesShiftPaymentDiffrence, [fldSalesShiftCountedAmount] = @fldSalesShiftCountedAmount, [fldSalesShiftPaymentCollected] = @fldSalesShiftPaymentCollected WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID"

                ' SqlCommand refuses to run on a connection that has a pending local transaction
                ' unless that transaction is set on the command, and the transaction must belong
                ' to scConnection.
                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60

                    cmCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                    cmCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = lngfldPaymentID
                    cmCommand.Parameters.Add("@fldSalesShiftPaymentAmount", SqlDbType.Money).Value = decfldSalesShiftPaymentAmount
                    cmCommand.Parameters.Add("@fldSalesShiftPaymentDiffrence", SqlDbType.Money).Value = decfldSalesShiftPaymentDiffrence
                    ' As in the overload without a transaction, a missing nullable value becomes
                    ' SQL NULL, independently for each of the two columns.
                    If decfldSalesShiftCountedAmount Is Nothing Then
                        cmCommand.Parameters.Add("@fldSalesShiftCountedAmount", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldSalesShiftCountedAmount", SqlDbType.Money).Value = decfldSalesShiftCountedAmount
                    End If
                    If decfldSalesShiftPaymentCollected Is Nothing Then
                        cmCommand.Parameters.Add("@fldSalesShiftPaymentCollected", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldSalesShiftPaymentCollected", SqlDbType.Money).Value = decfldSalesShiftPaymentCollected
                    End If

                    cmCommand.ExecuteNonQuery()
                End Using
            Catch exp As System.Threading.ThreadAbortException
                objTrace.Exception(exp)
                Throw
            Catch exp As Exception
                objTrace.Exception(exp)
                Throw New System.ApplicationException("clsDbSalesShiftPayments.Update: Error updating record in table ""SalesShiftPayments"": " & exp.Message, exp)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Updates a record in the SalesShiftPayments table
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object</param>
    ''' <param name="stTransaction">A valid SqlTransaction object</param>
    ''' <param name="drRow">clsDbSalesShiftPayments.clsDrSalesShiftPayments data row</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDbSalesShiftPayments.clsDrSalesShiftPayments)
        ' Writes a typed row's values inside the caller's transaction and otherwise matches the
        ' row-based overload without one, including taking the key from the row.
        Using objTrace As New TraceObject()
            Try
                Const strSQL As String = "UPDATE [SalesShiftPayments] SET [fldSalesShiftPaymentAmount] = @fldSalesShiftPaymentAmount, [fldSalesShiftPaymentDiffrence] = @fldSalesShiftPaymentDiffrence, [fldSalesShiftCountedAmount] = @fldSalesShiftCountedAmount, [fldSalesShiftPaymentCollected] = @fldSalesShiftPaymentCollected WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID"

                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60

                    ' The values are passed through unchanged from the row's indexer, exactly as
                    ' in the row-based overload without a transaction.
                    cmCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(clsDbSalesShiftPayments.FieldNamefldSalesShiftID)
                    cmCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = drRow(clsDbSalesShiftPayments.FieldNamefldPaymentID)
                    cmCommand.Parameters.Add("@fldSalesShiftPaymentAmount", SqlDbType.Money).Value = drRow(clsDbSalesShiftPayments.FieldNamefldSalesShiftPaymentAmount)
                    cmCommand.Parameters.Add("@fldSalesShiftPaymentDiffrence", SqlDbType.Money).Value = drRow(clsDbSalesShiftPayments.FieldNamefldSalesShiftPaymentDiffrence)
                    cmCommand.Parameters.Add("@fldSalesShiftCountedAmount", SqlDbType.Money).Value = drRow(clsDbSalesShiftPayments.FieldNamefldSalesShiftCountedAmount)
                    cmCommand.Parameters.Add("@fldSalesShiftPaymentCollected", SqlDbType.Money).Value = drRow(clsDbSalesShiftPayments.FieldNamefldSalesShiftPaymentCollected)

                    cmCommand.ExecuteNonQuery()
                End Using
            Catch exp As System.Threading.ThreadAbortException
                objTrace.Exception(exp)
                Throw
            Catch exp As Exception
                objTrace.Exception(exp)
                Throw New System.ApplicationException("clsDbSalesShiftPayments.Update: Error updating record in table ""SalesShiftPayments"": " & exp.Message, exp)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Updates a record in the SalesShiftPayments table
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object</param>
    ''' <param name="stTransaction">A valid SqlTransaction object</param>
    ''' <param name="lngfldSalesShiftID">Primary Key</param>
    ''' <param name="lngfldPaymentID">Primary Key</param>
    ''' <param name="aspParams">An array of SqlParameter objects</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldSalesShiftID As Int64, ByVal lngfldPaymentID As Int64, ByVal ParamArray aspParams() As SqlParameter)
        ' Performs a partial update inside the caller's transaction, building the SQL from the
        ' parameter names exactly as the ParamArray overload without a transaction does.
        Using objTrace As New TraceObject()
            Dim strSQL As String
            Dim lstFields As New List(Of String)

            Try
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstFields.Add(String.Format("[{0}] = {1}", spParam.ParameterName.TrimStart(New Char() {"@"c}), spParam.ParameterName))
                Next

                ' Example: a single parameter @fldSalesShiftPaymentAmount yields UPDATE
                ' [SalesShiftPayments] SET [fldSalesShiftPaymentAmount] =
                ' @fldSalesShiftPaymentAmount WHERE [fldSalesShiftID] = @fldSalesShiftID AND
                ' [fldPaymentID] = @fldPaymentID.
                strSQL = "UPDATE [SalesShiftPayments] SET " & String.Join(", ", lstFields.ToArray) & " WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID"

                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60

                    cmCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                    cmCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = lngfldPaymentID

                    cmCommand.Parameters.AddRange(aspParams)

                    cmCommand.ExecuteNonQuery()
                End Using
            Catch exp As System.Threading.ThreadAbortException
                objTrace.Exception(exp)
                Throw
            Catch exp As Exception
                objTrace.Exception(exp)
                Throw New System.ApplicationException("clsDbSalesShiftPayments.Update: Error updating record in table ""SalesShiftPayments"": " & exp.Message, exp)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Returns a new instance of the clsDbSalesShiftPayments.clsDrSalesShiftPayments class
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrSalesShiftPayments
        ' Reads the whole table into a typed table and returns only its first row, or Nothing when
        ' the table is empty. The SELECT has no ORDER BY, so the server chooses which row comes
        ' first.
        Using objTrace As New TraceObject()
            ' Starts as Nothing so that an empty result returns Nothing instead of failing.
            Dim drSalesShiftPayments As clsDrSalesShiftPayments = Nothing

            Try
                Const strSQL As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                ' Opens its own connection from the global connection string instead of taking the
                ' caller's, so the read runs outside any transaction the caller holds on another
                ' connection.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmCommand As New SqlCommand(strSQL, scConnection)
                        cmCommand.CommandTimeout = 60

                        Using daDataAdapter As New SqlDataAdapter(cmCommand)

                            Using dtDataTable As New clsDtSalesShiftPayments()
                                ' The CType below needs the rows this typed table creates to be
                                ' clsDrSalesShiftPayments instances; otherwise it throws an
                                ' InvalidCastException, which is then wrapped like any other
                                ' error.
                                daDataAdapter.Fill(dtDataTable)
                                ' The count check avoids indexing into an empty Rows collection,
                                ' which would throw.
                                If dtDataTable.Rows.Count > 0 Then
                                    drSalesShiftPayments = CType(dtDataTable.Rows(0), clsDrSalesShiftPayments)
                                End If
                            End Using
                        End Using
                    End Using

                    ' This explicit Close runs only on success. If an exception is thrown, the
                    ' Using block still disposes the connection, which closes it.
                    scConnection.Close()
                End Using
            Catch exp As System.Threading.ThreadAbortException
                objTrace.Exception(exp)
                Throw
            Catch exp As Exception
                objTrace.Exception(exp)
                Throw New System.ApplicationException("clsDbSalesShiftPayments.GetDataRow: Error retrieving data from table ""SalesShiftPayments"": " & exp.Message, exp)
            End Try

            ' Returned after the Try so the Nothing default covers the empty case, since every
            ' failure path has already thrown by this point.
            Return drSalesShiftPayments
        End Using
    End Function

    ''' <summary>
    ''' Returns a new instance of the clsDbSalesShiftPayments.clsDrSalesShiftPayments class
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrSalesShiftPayments
        ' Filters with one equality test per supplied parameter, joined with AND, and returns the
        ' first match or Nothing. With no parameters there is no WHERE clause, and the result is
        ' the first row of the whole table.
        Using objTrace As New TraceObject()
            Dim drSalesShiftPayments As clsDrSalesShiftPayments = Nothing

            Try
                Dim strSQL As String
                Dim lstWhere As New System.Collections.Generic.List(Of String)

                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Example: @fldPaymentID and @fldSalesShiftID give WHERE [fldPaymentID] =
                    ' @fldPaymentID AND [fldSalesShiftID] = @fldSalesShiftID. Trim removes '@'
                    ' from both ends of the name to form the column name.
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                ' This Join is the Visual Basic Strings.Join, which takes the array first and the
                ' separator second.
                If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmCommand As New SqlCommand(strSQL, scConnection)
                        cmCommand.CommandTimeout = 60

                        ' The caller's parameters supply both the values to compare and, through
                        ' their names, the columns being filtered.
                        cmCommand.Parameters.AddRange(aspParams)

                        Using daDataAdapter As New SqlDataAdapter(cmCommand)
                            Using dtDataTable As New clsDtSalesShiftPayments()
                                daDataAdapter.Fill(dtDataTable)

                                If dtDataTable.Rows.Count > 0 Then
                                    drSalesShiftPayments = CType(dtDataTable.Rows(0), clsDrSalesShiftPayments)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exp As System.Threading.ThreadAbortException
                objTrace.Exception(exp)
                Throw
            Catch exp As Exception
                objTrace.Exception(exp)
                Throw New System.ApplicationException("clsDbSalesShiftPayments.GetDataRow: Error retrieving data from table ""SalesShiftPayments"": " & exp.Message, exp)
            End Try

            Return drSalesShiftPayments
        End Using
    End Function

    ''' <summary>
    ''' Returns a new instance of the clsDbSalesShiftPayments.clsDrSalesShiftPayments class
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDrSalesShiftPayments
        ' Works like the parameter-filtered GetDataRow, but any parameter whose Value is a String
        ' is compared with LIKE, so the caller's own % and _ wildcards apply. For example, a
        ' String value of 'A%' matches text starting with A, while a non-string value still needs
        ' an exact match.
        Using objTrace As New TraceObject()
            Dim drSalesShiftPayments As clsDrSalesShiftPayments = Nothing

            Try
                Dim strSQL As String
                Dim lstWhere As New System.Collections.Generic.List(Of String)

                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The test looks at the runtime type of Value while the query is being built.
                    ' Nothing or DBNull.Value is not a String, so it gets '=', and a String with
                    ' no wildcards behaves much like an equality test.
                    If TypeOf (spParam.Value) Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmCommand As New SqlCommand(strSQL, scConnection)
                        cmCommand.CommandTimeout = 60

                        ' The parameters are bound unchanged, so any wildcard characters must
                        ' already be inside the String values.
                        cmCommand.Parameters.AddRange(aspParams)

                        Using daDataAdapter As New SqlDataAdapter(cmCommand)
                            Using dtDataTable As New clsDtSalesShiftPayments()
                                daDataAdapter.Fill(dtDataTable)

                                If dtDataTable.Rows.Count > 0 Then
                                    drSalesShiftPayments = CType(dtDataTable.Rows(0), clsDrSalesShiftPayments)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exp As System.Threading.ThreadAbortException
                objTrace.Exception(exp)
                Throw
            Catch exp As Exception
                objTrace.Exception(exp)
                Throw New System.ApplicationException("clsDbSalesShiftPayments.GetDataRow: Error retrieving data from table ""SalesShiftPayments"": " & exp.Message, exp)
            End Try

            Return drSalesShiftPayments
        End Using
    End Function

    ''' <summary>
    ''' Returns a new instance of the clsDbSalesShiftPayments.clsDrSalesShiftPayments class
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal lngfldSalesShiftID As Int64, ByVal lngfldPaymentID As Int64) As clsDrSalesShiftPayments
        ' Fetches the single record for a key pair and returns Nothing when no record has that
        ' pair.
        Using objTrace As New TraceObject()
            Dim drSalesShiftPayments As clsDrSalesShiftPayments = Nothing

            Try
                Const strSQL As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments] WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmCommand As New SqlCommand(strSQL, scConnection)
                        cmCommand.CommandTimeout = 60

                        ' AddWithValue infers the parameter type from the argument, and Int64 maps
                        ' to BigInt, matching the explicit types used in the Update overloads.
                        cmCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                        cmCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

                        Using daDataAdapter As New SqlDataAdapter(cmCommand)
                            Using dtDataTable As New clsDtSalesShiftPayments()
                                daDataAdapter.Fill(dtDataTable)

                                If dtDataTable.Rows.Count > 0 Then
                                    drSalesShiftPayments = CType(dtDataTable.Rows(0), clsDrSalesShiftPayments)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exp As System.Threading.ThreadAbortException
                objTrace.Exception(exp)
                Throw
            Catch exp As Exception
                objTrace.Exception(exp)
                Throw New System.ApplicationException("clsDbSalesShiftPayments.GetDataRow: Error retrieving data from table ""SalesShiftPayments"": " & exp.Message, exp)
            End Try

            Return drSalesShiftPayments
        End Using
    End Function

    ''' <summary>
    ''' Returns a new instance of the clsDbSalesShiftPayments.clsDtSalesShiftPayments class
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtSalesShiftPayments
        ' Returns every row of the table in a new typed table. Unlike in the row readers, the
        ' table is not disposed here, so the caller keeps it.
        Using objTrace As New TraceObject()
            Dim dtSalesShiftPayments As clsDtSalesShiftPayments

            Try
                Const strSQL As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmCommand As New SqlCommand(strSQL, scConnection)
                        cmCommand.CommandTimeout = 60

                        Using daDataAdapter As New SqlDataAdapter(cmCommand)

                            ' Created and filled inside the Using blocks, so if Fill fails, the
                            ' method throws before reaching the Return.
                            dtSalesShiftPayments = New clsDtSalesShiftPayments()
                            daDataAdapter.Fill(dtSalesShiftPayments)
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exp As System.Threading.ThreadAbortException
                objTrace.Exception(exp)
                Throw
            Catch exp As Exception
                objTrace.Exception(exp)
                Throw New System.ApplicationException("clsDbSalesShiftPayments.GetDataTable: Error retrieving data from table ""SalesShiftPayments"": " & exp.Message, exp)
            End Try

            Return dtSalesShiftPayments
        End Using
    End Function

End Class
