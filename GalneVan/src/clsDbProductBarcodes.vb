' Writes rows of the ProductBarcodes table. Each row pairs a product code with an alternate
' barcode number, plus that barcode's supplier and supplier code. Insert and Update each come in
' overloads of three kinds: some open their own connection from g_strConnectionString, some use an
' open connection the caller passes in, and some also enlist in the caller's SqlTransaction, so
' several writes can share one connection or commit together. Values arrive either as typed
' arguments or from a clsDrProductBarcodes row, read through the column-name constants below.
' Every method runs inside a modPerformance.TraceObject, hands any exception to it, and rethrows
' failures other than thread aborts wrapped in an ApplicationException that names the method and
' table.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductBarcodes

    ''' <summary>
    ''' Each column has a name constant and a SqlDbType constant. The name constants are the keys
    ''' used to read values out of clsDrProductBarcodes rows, and each type constant matches the
    ''' SqlDbType the methods below give that column's parameter.
    ''' </summary>
    Public Const FieldNamefldProductCode As String = "fldProductCode"
    Public Const FieldTypefldProductCode As SqlDbType = SqlDbType.VarChar
    ''' <summary>
    ''' The alternate barcode column is BigInt, so the typed overloads take it as Int64. Together
    ''' with the product code it forms the WHERE clause of every Update.
    ''' </summary>
    Public Const FieldNamefldProductAltBarcodes As String = "fldProductAltBarcodes"
    Public Const FieldTypefldProductAltBarcodes As SqlDbType = SqlDbType.BigInt
    Public Const FieldNamefldProductAltSupplier As String = "fldProductAltSupplier"
    Public Const FieldTypefldProductAltSupplier As SqlDbType = SqlDbType.VarChar
    ''' <summary>
    ''' The supplier code is the only NVarChar column, and the only value the typed overloads
    ''' translate from Nothing to DBNull.
    ''' </summary>
    Public Const FieldNamefldProductAltSupplierCode As String = "fldProductAltSupplierCode"
    Public Const FieldTypefldProductAltSupplierCode As SqlDbType = SqlDbType.NVarChar

#Region " Insert "

    ''' <summary>
    ''' Inserts one row over a connection of its own, opened here and disposed before returning, so
    ''' it cannot take part in a caller's transaction.
    ''' </summary>
    Friend Shared Sub Insert(ByVal strfldProductCode As String, ByVal lngfldProductAltBarcodes As Int64, ByVal strfldProductAltSupplier As String, ByVal strfldProductAltSupplierCode As String)

        ' The trace object's Using scope covers the whole call, including the catch blocks, so it
        ' is disposed only after any exception has been handed to it and rethrown.
        Using pt As New modPerformance.TraceObject

            Try
                ' Values go in as parameters rather than being concatenated into the text, so
                ' quotes or other special characters in the codes need no escaping.
                Dim strSQL As String = "INSERT INTO [ProductBarcodes] ([fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode]) VALUES (@fldProductCode, @fldProductAltBarcodes, @fldProductAltSupplier, @fldProductAltSupplierCode)"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdSql As New SqlCommand(strSQL, scConnection)
                        ' The statement gets 60 seconds before the client cancels it with a
                        ' SqlException, which the general catch below wraps.
                        cmdSql.CommandTimeout = 60
                        cmdSql.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                        cmdSql.Parameters.Add("@fldProductAltBarcodes", SqlDbType.BigInt).Value = lngfldProductAltBarcodes
                        cmdSql.Parameters.Add("@fldProductAltSupplier", SqlDbType.VarChar).Value = strfldProductAltSupplier
                        ' Only the supplier code is checked for Nothing. A Nothing here is sent as
                        ' SQL NULL via DBNull.Value, while the product code and supplier strings
                        ' are passed exactly as given.
                        If strfldProductAltSupplierCode Is Nothing Then
                            cmdSql.Parameters.Add("@fldProductAltSupplierCode", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            cmdSql.Parameters.Add("@fldProductAltSupplierCode", SqlDbType.NVarChar).Value = strfldProductAltSupplierCode
                        End If
                        ' The affected-row count that ExecuteNonQuery returns is discarded.
                        cmdSql.ExecuteNonQuery()
                    End Using
                    ' Close runs only on success. If the command throws, the enclosing Using still
                    ' disposes the connection.
                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' A thread abort is recorded and rethrown as is rather than wrapped, so callers
                ' see the original abort type.
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                ' Any other failure, such as a constraint violation or a timeout, becomes an
                ' ApplicationException. Its message prefixes the provider's message with the
                ' method and table name, and its InnerException keeps the original exception.
                Throw New ApplicationException("clsDbProductBarcodes.Insert: Error inserting record to table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Inserts the row's four values over its own connection. Values come straight from drRow.Item
    ''' through the column-name constants, with no Nothing-to-DBNull step, so whatever the row holds
    ''' for an absent supplier code is forwarded unchanged.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrProductBarcodes)

        Using pt As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "INSERT INTO [ProductBarcodes] ([fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode]) VALUES (@fldProductCode, @fldProductAltBarcodes, @fldProductAltSupplier, @fldProductAltSupplierCode)"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdSql As New SqlCommand(strSQL, scConnection)
                        cmdSql.CommandTimeout = 60
                        cmdSql.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCode)
                        ' The BigInt parameter receives the row's value as an Object. Conversion
                        ' to a 64-bit integer happens when the command executes, so an
                        ' unconvertible value fails there and is wrapped below.
                        cmdSql.Parameters.Add("@fldProductAltBarcodes", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldProductAltBarcodes)
                        cmdSql.Parameters.Add("@fldProductAltSupplier", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductAltSupplier)
                        cmdSql.Parameters.Add("@fldProductAltSupplierCode", SqlDbType.NVarChar).Value = drRow.Item(FieldNamefldProductAltSupplierCode)
                        cmdSql.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                ' The wrapped message uses the same Insert prefix as the typed overloads.
                Throw New ApplicationException("clsDbProductBarcodes.Insert: Error inserting record to table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Same insert as the first overload, but on the caller's connection, which must already be
    ''' open. It is neither opened nor closed here, so the caller keeps ownership and can run
    ''' several writes on it.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal strfldProductCode As String, ByVal lngfldProductAltBarcodes As Int64, ByVal strfldProductAltSupplier As String, ByVal strfldProductAltSupplierCode As String)

        Using pt As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "INSERT INTO [ProductBarcodes] ([fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode]) VALUES (@fldProductCode, @fldProductAltBarcodes, @fldProductAltSupplier, @fldProductAltSupplierCode)"
                ' No transaction is attached to this command. If the caller's connection has a
                ' pending local transaction, SqlClient refuses to execute it, so the transaction
                ' overload is needed in that case.
                Using cmdSql As New SqlCommand(strSQL, scConnection)
                    cmdSql.CommandTimeout = 60
                    cmdSql.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                    cmdSql.Parameters.Add("@fldProductAltBarcodes", SqlDbType.BigInt).Value = lngfldProductAltBarcodes
                    cmdSql.Parameters.Add("@fldProductAltSupplier", SqlDbType.VarChar).Value = strfldProductAltSupplier
                    If strfldProductAltSupplierCode Is Nothing Then
                        cmdSql.Parameters.Add("@fldProductAltSupplierCode", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdSql.Parameters.Add("@fldProductAltSupplierCode", SqlDbType.NVarChar).Value = strfldProductAltSupplierCode
                    End If
                    ' Nothing is closed after execution; the connection stays open for the
                    ' caller's next command.
                    cmdSql.ExecuteNonQuery()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.Insert: Error inserting record to table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Row-based insert on the caller's open connection. Like the other InsertManualKeys overloads,
    ''' it forwards drRow values without translating Nothing.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrProductBarcodes)

        Using pt As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "INSERT INTO [ProductBarcodes] ([fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode]) VALUES (@fldProductCode, @fldProductAltBarcodes, @fldProductAltSupplier, @fldProductAltSupplierCode)"
                Using cmdSql As New SqlCommand(strSQL, scConnection)
                    cmdSql.CommandTimeout = 60
                    cmdSql.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCode)
                    cmdSql.Parameters.Add("@fldProductAltBarcodes", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldProductAltBarcodes)
                    cmdSql.Parameters.Add("@fldProductAltSupplier", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductAltSupplier)
                    cmdSql.Parameters.Add("@fldProductAltSupplierCode", SqlDbType.NVarChar).Value = drRow.Item(FieldNamefldProductAltSupplierCode)
                    cmdSql.ExecuteNonQuery()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.Insert: Error inserting record to table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Typed insert enlisted in the caller's transaction, so the row is committed or rolled back
    ''' together with the caller's other work.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldProductCode As String, ByVal lngfldProductAltBarcodes As Int64, ByVal strfldProductAltSupplier As String, ByVal strfldProductAltSupplierCode As String)

        Using pt As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "INSERT INTO [ProductBarcodes] ([fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode]) VALUES (@fldProductCode, @fldProductAltBarcodes, @fldProductAltSupplier, @fldProductAltSupplierCode)"
                ' Passing stTransaction to the SqlCommand constructor is what enlists the command.
                ' On failure the exception is wrapped and rethrown, and rolling back the
                ' transaction is left to the caller.
                Using cmdSql As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSql.CommandTimeout = 60
                    cmdSql.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                    cmdSql.Parameters.Add("@fldProductAltBarcodes", SqlDbType.BigInt).Value = lngfldProductAltBarcodes
                    cmdSql.Parameters.Add("@fldProductAltSupplier", SqlDbType.VarChar).Value = strfldProductAltSupplier
                    If strfldProductAltSupplierCode Is Nothing Then
                        cmdSql.Parameters.Add("@fldProductAltSupplierCode", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdSql.Parameters.Add("@fldProductAltSupplierCode", SqlDbType.NVarChar).Value = strfldProductAltSupplierCode
                    End If
                    cmdSql.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.Insert: Error inserting record to table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Row-based insert inside the caller's transaction. Committing or rolling back stays with the
    ''' caller.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrProductBarcodes)

        Using pt As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "INSERT INTO [ProductBarcodes] ([fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode]) VALUES (@fldProductCode, @fldProductAltBarcodes, @fldProductAltSupplier, @fldProductAltSupplierCode)"
                Using cmdSql As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSql.CommandTimeout = 60
                    cmdSql.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCode)
                    cmdSql.Parameters.Add("@fldProductAltBarcodes", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldProductAltBarcodes)
                    cmdSql.Parameters.Add("@fldProductAltSupplier", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductAltSupplier)
                    cmdSql.Parameters.Add("@fldProductAltSupplierCode", SqlDbType.NVarChar).Value = drRow.Item(FieldNamefldProductAltSupplierCode)
                    cmdSql.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.Insert: Error inserting record to table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

#End Region
#Region " Update "

    ''' <summary>
    ''' Sets the supplier and supplier code on rows whose product code and alternate barcode both
    ''' match, using its own connection. The two key columns are never changed. If no row matches,
    ''' nothing is written and no error is raised, because the affected-row count is not checked.
    ''' </summary>
    Friend Shared Sub Update(ByVal strfldProductCode As String, ByVal lngfldProductAltBarcodes As Int64, ByVal strfldProductAltSupplier As String, ByVal strfldProductAltSupplierCode As String)

        Using pt As New modPerformance.TraceObject

            Try
                ' Example: code "A1", barcode 1234, supplier "S" and supplier code Nothing set
                ' fldProductAltSupplier to "S" and fldProductAltSupplierCode to NULL where
                ' fldProductCode is "A1" and fldProductAltBarcodes is 1234.
                Dim strSQL As String = "UPDATE [ProductBarcodes] SET [fldProductAltSupplier] = @fldProductAltSupplier, [fldProductAltSupplierCode] = @fldProductAltSupplierCode WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdSql As New SqlCommand(strSQL, scConnection)
                        cmdSql.CommandTimeout = 60
                        cmdSql.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                        cmdSql.Parameters.Add("@fldProductAltBarcodes", SqlDbType.BigInt).Value = lngfldProductAltBarcodes
                        cmdSql.Parameters.Add("@fldProductAltSupplier", SqlDbType.VarChar).Value = strfldProductAltSupplier
                        If strfldProductAltSupplierCode Is Nothing Then
                            cmdSql.Parameters.Add("@fldProductAltSupplierCode", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            cmdSql.Parameters.Add("@fldProductAltSupplierCode", SqlDbType.NVarChar).Value = strfldProductAltSupplierCode
                        End If
                        cmdSql.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.Update: Error updating record in table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using

    End Sub
    ''' <summary>
    ''' Row-based update over its own connection. The row's product code and barcode select the
    ''' target, and its other two values overwrite the stored ones. All four values are read through
    ''' drRow.Item by the name constants.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrProductBarcodes)

        Using pt As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "UPDATE [ProductBarcodes] SET [fldProductAltSupplier] = @fldProductAltSupplier, [fldProductAltSupplierCode] = @fldProductAltSupplierCode WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdSql As New SqlCommand(strSQL, scConnection)
                        cmdSql.CommandTimeout = 60
                        cmdSql.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCode)
                        cmdSql.Parameters.Add("@fldProductAltBarcodes", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldProductAltBarcodes)
                        cmdSql.Parameters.Add("@fldProductAltSupplier", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductAltSupplier)
                        cmdSql.Parameters.Add("@fldProductAltSupplierCode", SqlDbType.NVarChar).Value = drRow.Item(FieldNamefldProductAltSupplierCode)
                        cmdSql.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                ' Both the typed and the row-based Updates share this message prefix, so the text
                ' alone does not show which overload failed.
                Throw New ApplicationException("clsDbProductBarcodes.Update: Error updating record in table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Updates only the columns the caller lists, over its own connection. Each column is given as
    ''' a SqlParameter named "@" plus the column name, and the target row is found by product code
    ''' and barcode as in the other Updates.
    ''' </summary>
    Friend Shared Sub Update(ByVal strfldProductCode As String, ByVal lngfldProductAltBarcodes As Int64, ByVal ParamArray aspParams() As SqlParameter)

        Using pt As New modPerformance.TraceObject

            Dim strSQL As String

            Dim lstQuery As New List(Of String)
            Try
                ' Each parameter name becomes one assignment in the SET list. All names are
                ' checked before any connection is opened, so a bad name costs no database round
                ' trip.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        ' This is thrown inside the Try, so the general handler below catches and
                        ' rewraps it. For example, a parameter named "fldX" surfaces as
                        ' "clsDbProductBarcodes.Update: Error updating record in table
                        ' "ProductBarcodes": Parameter name missing leading '@'. Parameter: fldX".
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Example: the parameter "@fldProductAltSupplier" yields
                    ' "[fldProductAltSupplier] = @fldProductAltSupplier", so the column name is
                    ' taken from the parameter name itself.
                    lstQuery.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next

                ' Two parameters give "SET [fldProductAltSupplier] = @fldProductAltSupplier,
                ' [fldProductAltSupplierCode] = @fldProductAltSupplierCode". With no parameters
                ' the SET list is empty, the server rejects the statement, and the resulting
                ' SqlException is wrapped below.
                strSQL = "UPDATE [ProductBarcodes] SET " & String.Join(", ", lstQuery.ToArray) & " WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdSql As New SqlCommand(strSQL, scConnection)
                        cmdSql.CommandTimeout = 60
                        cmdSql.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                        cmdSql.Parameters.Add("@fldProductAltBarcodes", SqlDbType.BigInt).Value = lngfldProductAltBarcodes
                        ' The caller's own SqlParameter objects are added after the two key
                        ' parameters, carrying whatever type and value the caller set. SqlClient
                        ' rejects a parameter that already belongs to another command's
                        ' collection, so the same instances cannot be reused across calls without
                        ' removing them first.
                        cmdSql.Parameters.AddRange(aspParams)
                        cmdSql.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.Update: Error updating record in table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Typed update on the caller's already-open connection, which this method neither opens nor
    ''' closes. A Nothing supplier code is written as NULL.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal strfldProductCode As String, ByVal lngfldProductAltBarcodes As Int64, ByVal strfldProductAltSupplier As String, ByVal strfldProductAltSupplierCode As String)

        Using pt As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "UPDATE [ProductBarcodes] SET [fldProductAltSupplier] = @fldProductAltSupplier, [fldProductAltSupplierCode] = @fldProductAltSupplierCode WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes"
                Using cmdSql As New SqlCommand(strSQL, scConnection)
                    cmdSql.CommandTimeout = 60
                    cmdSql.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                    cmdSql.Parameters.Add("@fldProductAltBarcodes", SqlDbType.BigInt).Value = lngfldProductAltBarcodes
                    cmdSql.Parameters.Add("@fldProductAltSupplier", SqlDbType.VarChar).Value = strfldProductAltSupplier
                    If strfldProductAltSupplierCode Is Nothing Then
                        cmdSql.Parameters.Add("@fldProductAltSupplierCode", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdSql.Parameters.Add("@fldProductAltSupplierCode", SqlDbType.NVarChar).Value = strfldProductAltSupplierCode
                    End If
                    cmdSql.ExecuteNonQuery()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.Update: Error updating record in table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Row-based update on the caller's open connection. Key and new values come from drRow through
    ''' the column-name constants, with no Nothing-to-DBNull step.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrProductBarcodes)

        Using pt As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "UPDATE [ProductBarcodes] SET [fldProductAltSupplier] = @fldProductAltSupplier, [fldProductAltSupplierCode] = @fldProductAltSupplierCode WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes"
                Using cmdSql As New SqlCommand(strSQL, scConnection)
                    cmdSql.CommandTimeout = 60
                    cmdSql.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCode)
                    cmdSql.Parameters.Add("@fldProductAltBarcodes", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldProductAltBarcodes)
                    cmdSql.Parameters.Add("@fldProductAltSupplier", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductAltSupplier)
                    cmdSql.Parameters.Add("@fldProductAltSupplierCode", SqlDbType.NVarChar).Value = drRow.Item(FieldNamefldProductAltSupplierCode)
                    cmdSql.ExecuteNonQuery()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.Update: Error updating record in table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Column-list update on the caller's open connection. It builds the same SET clause as the
    ''' self-connecting column-list overload but takes no transaction, so it cannot run while that
    ''' connection has a pending local transaction.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal strfldProductCode As String, ByVal lngfldProductAltBarcodes As Int64, ByVal ParamArray aspParams() As SqlParameter)

        Using pt As New modPerformance.TraceObject

            Dim strSQL As String

            Dim lstQuery As New List(Of String)
            Try
                ' Validation happens before any command is created, so a bad name leaves the
                ' caller's connection untouched.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    lstQuery.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next

                strSQL = "UPDATE [ProductBarcodes] SET " & String.Join(", ", lstQuery.ToArray) & " WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes"

                Using cmdSql As New SqlCommand(strSQL, scConnection)
                    cmdSql.CommandTimeout = 60
                    cmdSql.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                    cmdSql.Parameters.Add("@fldProductAltBarcodes", SqlDbType.BigInt).Value = lngfldProductAltBarcodes
                    cmdSql.Parameters.AddRange(aspParams)
                    cmdSql.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.Update: Error updating record in table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Typed update enlisted in the caller's transaction. Of the Update overloads here, this is the
    ''' only one that takes a transaction, so row-based and column-list updates cannot join one.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldProductCode As String, ByVal lngfldProductAltBarcodes As Int64, ByVal strfldProductAltSupplier As String, ByVal strfldProductAltSupplierCode As String)

        Using pt As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "UPDATE [ProductBarcodes] SET [fldProductAltSupplier] = @fldProductAltSupplier, [fldProductAltSupplierCode] = @fldProductAltSupplierCode WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes"
                ' stTransaction has to belong to scConnection; SqlClient rejects a command whose
                ' transaction was started on a different connection.
                Using cmdSql As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSql.CommandTimeout = 60
                    cmdSql.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                    cmdSql.Parameters.Add("@fldProductAltBarcodes", SqlDbType.BigInt).Value = lngfldProductAltBarcodes
                    cmdSql.Parameters.Add("@fldProductAltSupplier", SqlDbType.VarChar).Value = strfldProductAltSupplier
                    If strfldProductAltSupplierCode Is Nothing Then
                        cmdSql.Parameters.Add("@fldProductAltSupplierCode", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdSql.Parameters.Add("@fldProductAltSupplierCode", SqlDbType.NVarChar).Value = strfldProductAltSupplierCode
                    End If
                    cmdSql.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.Update: Error updating record in table ""ProductBarcodes"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

#End Region

End Class
