' Writes rows of the PosMarkdownBarcodes SQL Server table through parameterized INSERT and UPDATE
' statements. Each row holds an integer ID, a barcode string, a decimal amount and an enabled
' flag. The insert methods come in three connection modes: one opens its own connection from
' modGlobals.g_strConnectionString, one uses an open connection the caller owns, and one uses that
' connection plus a caller's transaction. Auto-key variants let the server assign the ID and read
' it back with SELECT @@Identity on the same connection, while manual-key variants send the ID the
' caller gives them. Every method runs inside a modPerformance.TraceObject and hands failures to
' it; thread aborts are rethrown unchanged, and all other errors are rethrown wrapped in an
' ApplicationException.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosMarkdownBarcodes

#Region " Codebase Version "
    ''' <summary>
    ''' Each FieldName constant is the key the row-based methods use to index a
    ''' clsDrPosMarkdownBarcodes row. The SQL text below spells the column names out literally, so
    ''' renaming a column means changing both the constant and the statements.
    ''' </summary>
    Public Const FieldNameID As String = "ID"
    ''' <summary>
    ''' Each FieldType constant pairs with the FieldName above it and matches the SqlDbType the
    ''' methods below give that column's parameter, for example Int for ID.
    ''' </summary>
    Public Const FieldTypeID As SqlDbType = SqlDbType.Int

    Public Const FieldNameBarcode As String = "Barcode"
    Public Const FieldTypeBarcode As SqlDbType = SqlDbType.VarChar

    Public Const FieldNameAmount As String = "Amount"
    Public Const FieldTypeAmount As SqlDbType = SqlDbType.Decimal

    Public Const FieldNameEnabled As String = "Enabled"
    Public Const FieldTypeEnabled As SqlDbType = SqlDbType.Bit

#End Region

#Region " Codebase Version 3 "

    ''' <summary>
    ''' Inserts one row with a server-assigned ID on a connection it opens and closes itself, and
    ''' returns the new ID.
    ''' </summary>
    Friend Shared Function Insert(strBarcode As String, decAmount As Decimal, blnEnabled As Boolean) As Integer
        ' The trace object spans the whole call, including both error paths, and is disposed when
        ' the method leaves by return or by throw.
        Using objTrace As New modPerformance.TraceObject()
            Dim intID As Integer
            Try
                ' The column list omits ID, so the server supplies it.
                Dim strSql As String = "INSERT INTO [PosMarkdownBarcodes] ([Barcode], [Amount], [Enabled]) VALUES (@Barcode, @Amount, @Enabled)"
                ' A fresh connection per call means this insert commits on its own, outside any
                ' SqlTransaction the caller may hold.
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        ' Allows each command 60 seconds instead of the SqlCommand default of 30.
                        scCommand.CommandTimeout = 60
                        ' Values travel as typed parameters rather than being joined into the SQL
                        ' text, so a barcode containing quotes is stored exactly as given.
                        scCommand.Parameters.Add("@Barcode", SqlDbType.VarChar).Value = strBarcode
                        scCommand.Parameters.Add("@Amount", SqlDbType.Decimal).Value = decAmount
                        scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
                        ' The affected-row count is ignored; a constraint violation surfaces as a
                        ' SqlException and is wrapped by the handler below.
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' @@Identity is scoped to the session, so this query must run on the same open
                    ' connection as the INSERT; on a new connection it would not see this row's
                    ' ID.
                    Using scIdentity As New SqlCommand("SELECT @@Identity", scConnection)
                        scIdentity.CommandTimeout = 60
                        ' The server returns @@Identity as a numeric value, so CInt narrows it to
                        ' Integer; for example, a numeric 42 becomes the Integer 42.
                        intID = CInt(scIdentity.ExecuteScalar())
                    End Using
                    ' Closes the connection before the Using ends; the Using still closes it when
                    ' an exception skips this line.
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' The trace object receives the abort first, and the bare Throw then rethrows it
                ' unchanged so the general handler below never wraps it.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Any other failure, such as a SqlException or a connection error, goes to the
                ' trace object and is rethrown as an ApplicationException that names the method
                ' and table and keeps the original as InnerException.
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Insert: Error inserting record to table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
            ' This line is reached only when both commands succeeded, so intID always holds the
            ' value read back from @@Identity.
            Return intID
        End Using
    End Function

    ''' <summary>
    ''' Inserts a row with a caller-chosen ID on its own connection. If ID is an identity column,
    ''' SQL Server rejects an explicit value unless IDENTITY_INSERT is on for the table in that
    ''' session, and this fresh connection does not set it.
    ''' </summary>
    Friend Shared Sub Insert(intID As Integer, strBarcode As String, decAmount As Decimal, blnEnabled As Boolean)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String = "INSERT INTO [PosMarkdownBarcodes] ([ID], [Barcode], [Amount], [Enabled]) VALUES (@ID, @Barcode, @Amount, @Enabled)"
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' @ID is sent as Int, matching FieldTypeID; nothing is read back because
                        ' the caller already knows the key.
                        scCommand.Parameters.Add("@ID", SqlDbType.Int).Value = intID
                        scCommand.Parameters.Add("@Barcode", SqlDbType.VarChar).Value = strBarcode
                        scCommand.Parameters.Add("@Amount", SqlDbType.Decimal).Value = decAmount
                        scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Insert: Error inserting record to table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based form of the auto-key insert. It reads Barcode, Amount and Enabled from drRow by
    ''' their FieldName keys and writes the server-assigned ID back into drRow, so the caller's row
    ''' object changes in place.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(drRow As clsDbPosMarkdownBarcodes.clsDrPosMarkdownBarcodes)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String = "INSERT INTO [PosMarkdownBarcodes] ([Barcode], [Amount], [Enabled]) VALUES (@Barcode, @Amount, @Enabled)"
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The row's field values are passed as they are; each parameter's
                        ' SqlDbType governs how the provider converts them.
                        scCommand.Parameters.Add("@Barcode", SqlDbType.VarChar).Value = drRow(FieldNameBarcode)
                        scCommand.Parameters.Add("@Amount", SqlDbType.Decimal).Value = drRow(FieldNameAmount)
                        scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
                        scCommand.ExecuteNonQuery()
                    End Using
                    Using scIdentity As New SqlCommand("SELECT @@Identity", scConnection)
                        scIdentity.CommandTimeout = 60
                        ' Unlike the Function overloads, this stores the raw ExecuteScalar result
                        ' in the row without CInt, leaving any conversion to the row's ID field.
                        drRow(FieldNameID) = scIdentity.ExecuteScalar()
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.InsertAutoKeys: Error inserting record to table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based manual-key insert: drRow must already hold its ID, and the row is only read, never
    ''' modified.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(drRow As clsDbPosMarkdownBarcodes.clsDrPosMarkdownBarcodes)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String = "INSERT INTO [PosMarkdownBarcodes] ([ID], [Barcode], [Amount], [Enabled]) VALUES (@ID, @Barcode, @Amount, @Enabled)"
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@ID", SqlDbType.Int).Value = drRow(FieldNameID)
                        scCommand.Parameters.Add("@Barcode", SqlDbType.VarChar).Value = drRow(FieldNameBarcode)
                        scCommand.Parameters.Add("@Amount", SqlDbType.Decimal).Value = drRow(FieldNameAmount)
                        scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Insert: Error inserting record to table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The same auto-key insert, but on a connection the caller owns. The connection must already
    ''' be open, and this method neither opens nor closes it, so several calls can share one
    ''' connection.
    ''' </summary>
    Friend Shared Function Insert(scConnection As SqlConnection, strBarcode As String, decAmount As Decimal, blnEnabled As Boolean) As Integer
        Using objTrace As New modPerformance.TraceObject()
            Dim intID As Integer
            Try
                Dim strSql As String = "INSERT INTO [PosMarkdownBarcodes] ([Barcode], [Amount], [Enabled]) VALUES (@Barcode, @Amount, @Enabled)"
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@Barcode", SqlDbType.VarChar).Value = strBarcode
                    scCommand.Parameters.Add("@Amount", SqlDbType.Decimal).Value = decAmount
                    scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
                    scCommand.ExecuteNonQuery()
                End Using
                ' Reusing scConnection keeps the identity query in the INSERT's session, which
                ' @@Identity requires.
                Using scIdentity As New SqlCommand("SELECT @@Identity", scConnection)
                    scIdentity.CommandTimeout = 60
                    intID = CInt(scIdentity.ExecuteScalar())
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Insert: Error inserting record to table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
            Return intID
        End Using
    End Function

    ''' <summary>
    ''' Manual-key insert on the caller's open connection. Because the session belongs to the
    ''' caller, any session setting applied earlier, such as IDENTITY_INSERT, stays in effect for
    ''' this statement.
    ''' </summary>
    Friend Shared Sub Insert(scConnection As SqlConnection, intID As Integer, strBarcode As String, decAmount As Decimal, blnEnabled As Boolean)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String = "INSERT INTO [PosMarkdownBarcodes] ([ID], [Barcode], [Amount], [Enabled]) VALUES (@ID, @Barcode, @Amount, @Enabled)"
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@ID", SqlDbType.Int).Value = intID
                    scCommand.Parameters.Add("@Barcode", SqlDbType.VarChar).Value = strBarcode
                    scCommand.Parameters.Add("@Amount", SqlDbType.Decimal).Value = decAmount
                    scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Insert: Error inserting record to table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based auto-key insert on the caller's open connection. On success drRow's ID field holds
    ''' the new key; on failure it is left as it was, because the assignment is the last step.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(scConnection As SqlConnection, drRow As clsDbPosMarkdownBarcodes.clsDrPosMarkdownBarcodes)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String = "INSERT INTO [PosMarkdownBarcodes] ([Barcode], [Amount], [Enabled]) VALUES (@Barcode, @Amount, @Enabled)"
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@Barcode", SqlDbType.VarChar).Value = drRow(FieldNameBarcode)
                    scCommand.Parameters.Add("@Amount", SqlDbType.Decimal).Value = drRow(FieldNameAmount)
                    scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
                    scCommand.ExecuteNonQuery()
                End Using
                Using scIdentity As New SqlCommand("SELECT @@Identity", scConnection)
                    scIdentity.CommandTimeout = 60
                    drRow(FieldNameID) = scIdentity.ExecuteScalar()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.InsertAutoKeys: Error inserting record to table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based manual-key insert on the caller's open connection; drRow supplies all four fields,
    ''' ID included.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(scConnection As SqlConnection, drRow As clsDbPosMarkdownBarcodes.clsDrPosMarkdownBarcodes)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String = "INSERT INTO [PosMarkdownBarcodes] ([ID], [Barcode], [Amount], [Enabled]) VALUES (@ID, @Barcode, @Amount, @Enabled)"
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@ID", SqlDbType.Int).Value = drRow(FieldNameID)
                    scCommand.Parameters.Add("@Barcode", SqlDbType.VarChar).Value = drRow(FieldNameBarcode)
                    scCommand.Parameters.Add("@Amount", SqlDbType.Decimal).Value = drRow(FieldNameAmount)
                    scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Insert: Error inserting record to table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Transactional auto-key insert. stTransaction must be the pending transaction on
    ''' scConnection, and the new row becomes permanent only when the caller commits it. A rollback
    ''' discards the row but not the ID value returned here.
    ''' </summary>
    Friend Shared Function Insert(scConnection As SqlConnection, stTransaction As SqlTransaction, strBarcode As String, decAmount As Decimal, blnEnabled As Boolean) As Integer
        Using objTrace As New modPerformance.TraceObject()
            Dim intID As Integer
            Try
                Dim strSql As String = "INSERT INTO [PosMarkdownBarcodes] ([Barcode], [Amount], [Enabled]) VALUES (@Barcode, @Amount, @Enabled)"
                ' The transaction is attached to the command because SqlClient refuses to run a
                ' command on a connection with a pending local transaction unless the command
                ' carries that transaction.
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@Barcode", SqlDbType.VarChar).Value = strBarcode
                    scCommand.Parameters.Add("@Amount", SqlDbType.Decimal).Value = decAmount
                    scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
                    scCommand.ExecuteNonQuery()
                End Using
                ' The identity query takes the same transaction for the same reason, and it stays
                ' in the INSERT's session.
                Using scIdentity As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    scIdentity.CommandTimeout = 60
                    intID = CInt(scIdentity.ExecuteScalar())
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Insert: Error inserting record to table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
            Return intID
        End Using
    End Function

    ''' <summary>
    ''' Transactional manual-key insert. Nothing is committed or rolled back here, so the caller
    ''' decides the outcome, including after this method throws.
    ''' </summary>
    Friend Shared Sub Insert(scConnection As SqlConnection, stTransaction As SqlTransaction, intID As Integer, strBarcode As String, decAmount As Decimal, blnEnabled As Boolean)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String = "INSERT INTO [PosMarkdownBarcodes] ([ID], [Barcode], [Amount], [Enabled]) VALUES (@ID, @Barcode, @Amount, @Enabled)"
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@ID", SqlDbType.Int).Value = intID
                    scCommand.Parameters.Add("@Barcode", SqlDbType.VarChar).Value = strBarcode
                    scCommand.Parameters.Add("@Amount", SqlDbType.Decimal).Value = decAmount
                    scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Insert: Error inserting record to table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based auto-key insert inside the caller's transaction. drRow's ID is set before any
    ''' commit, so after a rollback the row object still carries an ID that no stored row has.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(scConnection As SqlConnection, stTransaction As SqlTransaction, drRow As clsDbPosMarkdownBarcodes.clsDrPosMarkdownBarcodes)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String = "INSERT INTO [PosMarkdownBarcodes] ([Barcode], [Amount], [Enabled]) VALUES (@Barcode, @Amount, @Enabled)"
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@Barcode", SqlDbType.VarChar).Value = drRow(FieldNameBarcode)
                    scCommand.Parameters.Add("@Amount", SqlDbType.Decimal).Value = drRow(FieldNameAmount)
                    scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
                    scCommand.ExecuteNonQuery()
                End Using
                Using scIdentity As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    scIdentity.CommandTimeout = 60
                    drRow(FieldNameID) = scIdentity.ExecuteScalar()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.InsertAutoKeys: Error inserting record to table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based manual-key insert inside the caller's transaction; all four fields, ID included,
    ''' come from drRow.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(scConnection As SqlConnection, stTransaction As SqlTransaction, drRow As clsDbPosMarkdownBarcodes.clsDrPosMarkdownBarcodes)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String = "INSERT INTO [PosMarkdownBarcodes] ([ID], [Barcode], [Amount], [Enabled]) VALUES (@ID, @Barcode, @Amount, @Enabled)"
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@ID", SqlDbType.Int).Value = drRow(FieldNameID)
                    scCommand.Parameters.Add("@Barcode", SqlDbType.VarChar).Value = drRow(FieldNameBarcode)
                    scCommand.Parameters.Add("@Amount", SqlDbType.Decimal).Value = drRow(FieldNameAmount)
                    scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Insert: Error inserting record to table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Overwrites Barcode, Amount and Enabled of the row whose ID equals intID, on a connection
    ''' opened for this call; the ID itself is never changed.
    ''' </summary>
    Friend Shared Sub Update(intID As Integer, strBarcode As String, decAmount As Decimal, blnEnabled As Boolean)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String = "UPDATE [PosMarkdownBarcodes] SET [Barcode] = @Barcode, [Amount] = @Amount, [Enabled] = @Enabled WHERE [ID] = @ID"
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@ID", SqlDbType.Int).Value = intID
                        scCommand.Parameters.Add("@Barcode", SqlDbType.VarChar).Value = strBarcode
                        scCommand.Parameters.Add("@Amount", SqlDbType.Decimal).Value = decAmount
                        scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
                        ' If no row has that ID, the UPDATE affects zero rows and the method
                        ' returns normally, because the count is not checked.
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Update: Error updating record in table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based full update: drRow's ID selects the stored row, and its other three fields replace
    ''' the stored values.
    ''' </summary>
    Friend Shared Sub Update(drRow As clsDbPosMarkdownBarcodes.clsDrPosMarkdownBarcodes)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String = "UPDATE [PosMarkdownBarcodes] SET [Barcode] = @Barcode, [Amount] = @Amount, [Enabled] = @Enabled WHERE [ID] = @ID"
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@ID", SqlDbType.Int).Value = drRow(FieldNameID)
                        scCommand.Parameters.Add("@Barcode", SqlDbType.VarChar).Value = drRow(FieldNameBarcode)
                        scCommand.Parameters.Add("@Amount", SqlDbType.Decimal).Value = drRow(FieldNameAmount)
                        scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Update: Error updating record in table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Partial update of the row whose ID is intID. Only the columns named by the given parameters
    ''' are set, and each column name is the parameter's name with its leading '@' removed.
    ''' </summary>
    Friend Shared Sub Update(intID As Integer, ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject()
            Dim strSql As String
            Dim lstSet As New List(Of String)
            Try
                For Each spParam As SqlParameter In aspParams
                    ' A name without a leading '@' is rejected before any connection opens.
                    ' Because the throw is inside the Try, it reaches the caller wrapped as an
                    ' Update ApplicationException.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' For example, a parameter named @Amount adds the clause [Amount] = @Amount.
                    lstSet.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With @Amount and @Enabled passed, the text becomes UPDATE [PosMarkdownBarcodes]
                ' SET [Amount] = @Amount, [Enabled] = @Enabled WHERE [ID] = @ID. With no
                ' parameters the SET list is empty, the server rejects the statement, and the
                ' error comes back wrapped.
                strSql = "UPDATE [PosMarkdownBarcodes] SET " & String.Join(", ", lstSet.ToArray()) & " WHERE [ID] = @ID"
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' @ID is always added here for the WHERE clause, so a caller parameter
                        ' with that name would collide with it.
                        scCommand.Parameters.Add("@ID", SqlDbType.Int).Value = intID
                        ' The caller's SqlParameter objects are added as they are, with their own
                        ' types and values; SqlClient lets a parameter belong to only one
                        ' command's collection at a time.
                        scCommand.Parameters.AddRange(aspParams)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Update: Error updating record in table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

End Class
