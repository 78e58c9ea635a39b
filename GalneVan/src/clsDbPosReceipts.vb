' Writes and reads rows of the PosReceipts table through parameterized SQL; each row has a
' ReceiptName, a ReceiptSortOrder and a ReceiptXslt. Insert, InsertManualKeys and Update each come
' in three connection shapes: one opens its own connection from g_strConnectionString, one runs on
' a connection the caller has already opened, and one also enlists the command in the caller's
' SqlTransaction. The value overloads take the columns as arguments, the row overloads read them
' from a clsDrPosReceipts by the FieldName constants, and the ParamArray Update builds its SET
' list from the parameters it is given. Every Update finds its rows by ReceiptName. Each method
' reports failures to a TraceObject and rethrows them wrapped in an ApplicationException, except
' thread aborts, which pass through unchanged.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosReceipts

  ''' <summary>
  ''' Each column has a pair of constants: its name and the SqlDbType it is sent as. The row
  ''' overloads below use the names as indexer keys on clsDrPosReceipts, so a renamed column must
  ''' change here as well as in the SQL text.
  ''' </summary>
  Public Const FieldNameReceiptName As String = "ReceiptName" ' StringColumn
  Public Const FieldTypeReceiptName As SqlDbType = SqlDbType.VarChar
  Public Const FieldNameReceiptSortOrder As String = "ReceiptSortOrder" ' Int32Column
  Public Const FieldTypeReceiptSortOrder As SqlDbType = SqlDbType.Int
  Public Const FieldNameReceiptXslt As String = "ReceiptXslt" ' StringColumn
  Public Const FieldTypeReceiptXslt As SqlDbType = SqlDbType.VarChar

  ''' <summary>
  ''' Self-contained insert: it opens a connection, runs one INSERT and closes the connection, so it
  ''' cannot join a larger unit of work. Use the transaction overload when several writes must
  ''' succeed or fail together.
  ''' </summary>
  Friend Shared Sub Insert(ByVal strReceiptName As String, ByVal intReceiptSortOrder As Integer, ByVal strReceiptXslt As String)
    Using objTrace As New TraceObject
      Try
        Dim strSqlCmd As String = _
            "INSERT INTO [PosReceipts] " & _
                "([ReceiptName], [ReceiptSortOrder], [ReceiptXslt]) " & _
            "VALUES " & _
                "(@ReceiptName, @ReceiptSortOrder, @ReceiptXslt)"
        ' A new connection is built from g_strConnectionString on each call, so that global must
        ' be set before any method that opens its own connection is called.
        Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As New System.Data.SqlClient.SqlCommand(strSqlCmd, scConnection)
            ' Sixty seconds, rather than the SqlCommand default of thirty. The same limit is used
            ' by every command in this class.
            scCommand.CommandTimeout = 60
            ' strReceiptName - StringColumn
            scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
            ' intReceiptSortOrder - Int32Column
            scCommand.Parameters.Add("@ReceiptSortOrder", SqlDbType.Int).Value = intReceiptSortOrder
            ' strReceiptXslt - StringColumn
            scCommand.Parameters.Add("@ReceiptXslt", SqlDbType.VarChar).Value = strReceiptXslt
            ' The affected-row count is discarded. A server error, such as a constraint violation,
            ' is raised here and ends up in the wrapping ApplicationException below.
            scCommand.ExecuteNonQuery()
          End Using ' scCommand
          ' The Using block would close the connection on Dispose anyway. Closing here only
          ' releases it as soon as the command has finished.
          scConnection.Close()
        End Using ' scConnection
      Catch exThreadAbort As Threading.ThreadAbortException
        ' A thread abort is traced but not wrapped, so callers still see a ThreadAbortException.
        ' Plain Throw keeps its original stack trace.
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        ' Any other failure is traced first. It is then replaced by an ApplicationException whose
        ' message names the method and table and carries the server text. The original exception
        ' stays available as InnerException.
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.Insert: Error inserting record to table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using ' objTrace
  End Sub ' Insert

  ''' <summary>
  ''' Same INSERT as the value overload, but the three values come from a typed row. The row does
  ''' not need to belong to any table that is saved elsewhere.
  ''' </summary>
  Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrPosReceipts)
    Using objTrace As New TraceObject
      Try
        Dim strSqlCmd As String = _
            "INSERT INTO [PosReceipts] " & _
                "([ReceiptName], [ReceiptSortOrder], [ReceiptXslt]) " & _
            "VALUES " & _
                "(@ReceiptName, @ReceiptSortOrder, @ReceiptXslt)"
        Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()
          ' The row indexer returns Object, so a column holding DBNull.Value is sent as SQL NULL.
          ' No conversion to String or Integer happens before the value reaches SqlClient.
          Using scCommand As New System.Data.SqlClient.SqlCommand(strSqlCmd, scConnection)
            scCommand.CommandTimeout = 60
            ' strReceiptName - StringColumn
            scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = drRow(FieldNameReceiptName)
            ' intReceiptSortOrder - Int32Column
            scCommand.Parameters.Add("@ReceiptSortOrder", SqlDbType.Int).Value = drRow(FieldNameReceiptSortOrder)
            ' strReceiptXslt - StringColumn
            scCommand.Parameters.Add("@ReceiptXslt", SqlDbType.VarChar).Value = drRow(FieldNameReceiptXslt)
            scCommand.ExecuteNonQuery()
          End Using ' scCommand
          scConnection.Close()
        End Using ' scConnection
      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.Insert: Error inserting record to table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using ' objTrace
  End Sub ' InsertManualKeys

  ''' <summary>
  ''' Runs on a connection the caller owns. The connection must already be open, and it is neither
  ''' opened nor closed here, so the caller can issue several commands on one connection.
  ''' </summary>
  Friend Shared Sub Insert(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal strReceiptName As String, ByVal intReceiptSortOrder As Integer, ByVal strReceiptXslt As String)
    Using objTrace As New TraceObject
      Try
        Dim strSqlCmd As String = _
            "INSERT INTO [PosReceipts] " & _
                "([ReceiptName], [ReceiptSortOrder], [ReceiptXslt]) " & _
            "VALUES " & _
                "(@ReceiptName, @ReceiptSortOrder, @ReceiptXslt)"
        ' No transaction is attached. If the caller has a local transaction pending on this
        ' connection, SqlClient refuses to run the command, and the transaction overload must be
        ' used instead.
        Using scCommand As New System.Data.SqlClient.SqlCommand(strSqlCmd, scConnection)
          scCommand.CommandTimeout = 60
          ' strReceiptName - StringColumn
          scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
          ' intReceiptSortOrder - Int32Column
          scCommand.Parameters.Add("@ReceiptSortOrder", SqlDbType.Int).Value = intReceiptSortOrder
          ' strReceiptXslt - StringColumn
          scCommand.Parameters.Add("@ReceiptXslt", SqlDbType.VarChar).Value = strReceiptXslt
          scCommand.ExecuteNonQuery()
        End Using ' scCommand
      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.Insert: Error inserting record to table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using ' objTrace
  End Sub ' Insert

  ''' <summary>
  ''' Row-based insert on the caller's open connection. Lifetime and transaction rules are the same
  ''' as for the value overload that also takes a connection.
  ''' </summary>
  Friend Shared Sub InsertManualKeys(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal drRow As clsDrPosReceipts)
    Using objTrace As New TraceObject
      Try
        Dim strSqlCmd As String = _
            "INSERT INTO [PosReceipts] " & _
                "([ReceiptName], [ReceiptSortOrder], [ReceiptXslt]) " & _
            "VALUES " & _
                "(@ReceiptName, @ReceiptSortOrder, @ReceiptXslt)"
        Using scCommand As New System.Data.SqlClient.SqlCommand(strSqlCmd, scConnection)
          scCommand.CommandTimeout = 60
          ' strReceiptName - StringColumn
          scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = drRow(FieldNameReceiptName)
          ' intReceiptSortOrder - Int32Column
          scCommand.Parameters.Add("@ReceiptSortOrder", SqlDbType.Int).Value = drRow(FieldNameReceiptSortOrder)
          ' strReceiptXslt - StringColumn
          scCommand.Parameters.Add("@ReceiptXslt", SqlDbType.VarChar).Value = drRow(FieldNameReceiptXslt)
          scCommand.ExecuteNonQuery()
        End Using ' scCommand
      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.Insert: Error inserting record to table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using ' objTrace
  End Sub ' InsertManualKeys

  ''' <summary>
  ''' Insert inside the caller's transaction. The caller owns both the connection and the
  ''' transaction, and decides whether to commit or roll back. A failure here is only rethrown and
  ''' does not roll anything back.
  ''' </summary>
  Friend Shared Sub Insert(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal strReceiptName As String, ByVal intReceiptSortOrder As Integer, ByVal strReceiptXslt As String)
    Using objTrace As New TraceObject
      Try
        Dim strSqlCmd As String = _
            "INSERT INTO [PosReceipts] " & _
                "([ReceiptName], [ReceiptSortOrder], [ReceiptXslt]) " & _
            "VALUES " & _
                "(@ReceiptName, @ReceiptSortOrder, @ReceiptXslt)"
        ' Passing stTransaction enlists the command, which SqlClient requires when the connection
        ' has a pending local transaction. The transaction must belong to scConnection.
        Using scCommand As New System.Data.SqlClient.SqlCommand(strSqlCmd, scConnection, stTransaction)
          scCommand.CommandTimeout = 60
          ' strReceiptName - StringColumn
          scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
          ' intReceiptSortOrder - Int32Column
          scCommand.Parameters.Add("@ReceiptSortOrder", SqlDbType.Int).Value = intReceiptSortOrder
          ' strReceiptXslt - StringColumn
          scCommand.Parameters.Add("@ReceiptXslt", SqlDbType.VarChar).Value = strReceiptXslt
          scCommand.ExecuteNonQuery()
        End Using ' scCommand
      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.Insert: Error inserting record to table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using ' objTrace
  End Sub ' Insert

  ''' <summary>
  ''' Row-based insert inside the caller's transaction, with the same connection and commit rules as
  ''' the value overload above.
  ''' </summary>
  Friend Shared Sub InsertManualKeys(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal drRow As clsDrPosReceipts)
    Using objTrace As New TraceObject
      Try
        Dim strSqlCmd As String = _
            "INSERT INTO [PosReceipts] " & _
                "([ReceiptName], [ReceiptSortOrder], [ReceiptXslt]) " & _
            "VALUES " & _
                "(@ReceiptName, @ReceiptSortOrder, @ReceiptXslt)"
        Using scCommand As New System.Data.SqlClient.SqlCommand(strSqlCmd, scConnection, stTransaction)
          scCommand.CommandTimeout = 60
          ' strReceiptName - StringColumn
          scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = drRow(FieldNameReceiptName)
          ' intReceiptSortOrder - Int32Column
          scCommand.Parameters.Add("@ReceiptSortOrder", SqlDbType.Int).Value = drRow(FieldNameReceiptSortOrder)
          ' strReceiptXslt - StringColumn
          scCommand.Parameters.Add("@ReceiptXslt", SqlDbType.VarChar).Value = drRow(FieldNameReceiptXslt)
          scCommand.ExecuteNonQuery()
        End Using ' scCommand
      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.Insert: Error inserting record to table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using ' objTrace
  End Sub ' InsertManualKeys

  ''' <summary>
  ''' Overwrites ReceiptSortOrder and ReceiptXslt on the rows whose ReceiptName equals
  ''' strReceiptName. Both columns are always written, so the caller must supply their current
  ''' values even when only one of them changes.
  ''' </summary>
  Friend Shared Sub Update(ByVal strReceiptName As String, ByVal intReceiptSortOrder As Integer, ByVal strReceiptXslt As String)
    Using objTrace As New TraceObject
      Try
        ' ReceiptName appears only in the WHERE clause, so no Update overload can rename a
        ' receipt. The name serves purely as the lookup key.
        Dim strSqlCmd As String = _
            "UPDATE [PosReceipts] " & _
               "SET [ReceiptSortOrder] = @ReceiptSortOrder, " & _
                   "[ReceiptXslt] = @ReceiptXslt " & _
            "WHERE [ReceiptName] = @ReceiptName"
        Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As New System.Data.SqlClient.SqlCommand(strSqlCmd, scConnection)
            scCommand.CommandTimeout = 60
            ' strReceiptName - StringColumn
            scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
            ' intReceiptSortOrder - Int32Column
            scCommand.Parameters.Add("@ReceiptSortOrder", SqlDbType.Int).Value = intReceiptSortOrder
            ' strReceiptXslt - StringColumn
            scCommand.Parameters.Add("@ReceiptXslt", SqlDbType.VarChar).Value = strReceiptXslt
            ' The affected-row count is ignored. An unknown ReceiptName therefore updates nothing
            ' and raises no error, and callers cannot tell that case from a successful update.
            scCommand.ExecuteNonQuery()
          End Using ' scCommand
          scConnection.Close()
        End Using ' scConnection
      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.Update: Error updating record in table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using ' objTrace
  End Sub ' Update

  ''' <summary>
  ''' Row-based full update that opens its own connection. The key and both new values are read from
  ''' drRow by column name.
  ''' </summary>
  Friend Shared Sub Update(ByVal drRow As clsDrPosReceipts)
    Using objTrace As New TraceObject
      Try
        Dim strSqlCmd As String = _
            "UPDATE [PosReceipts] " & _
               "SET [ReceiptSortOrder] = @ReceiptSortOrder, " & _
                   "[ReceiptXslt] = @ReceiptXslt " & _
            "WHERE [ReceiptName] = @ReceiptName"
        Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As New System.Data.SqlClient.SqlCommand(strSqlCmd, scConnection)
            scCommand.CommandTimeout = 60
            ' strReceiptName - StringColumn
            scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = drRow(FieldNameReceiptName)
            ' intReceiptSortOrder - Int32Column
            scCommand.Parameters.Add("@ReceiptSortOrder", SqlDbType.Int).Value = drRow(FieldNameReceiptSortOrder)
            ' strReceiptXslt - StringColumn
            scCommand.Parameters.Add("@ReceiptXslt", SqlDbType.VarChar).Value = drRow(FieldNameReceiptXslt)
            scCommand.ExecuteNonQuery()
          End Using ' scCommand
          scConnection.Close()
        End Using ' scConnection
      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.Update: Error updating record in table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using ' objTrace
  End Sub ' Update

  ''' <summary>
  ''' Partial update that sets only the columns named by the given parameters. Each parameter name,
  ''' minus its leading '@', must equal a PosReceipts column, because the name is turned directly
  ''' into column text.
  ''' </summary>
  Friend Shared Sub Update(ByVal strReceiptName As String, ByVal ParamArray aspParams As SqlParameter())
    Using objTrace As New TraceObject
      Try
        ' For code readability, assume all columns were supplied in aspParams, 
        ' because only the columns which will be updated should be in aspParams
        Dim aList As New List(Of String)
        ' The SET list is built in the order the parameters arrive. No column is checked against
        ' the table, so a wrong name only fails when the server runs the statement.
        For Each spParam As SqlParameter In aspParams
          ' This exception is raised inside the Try, so the Catch below catches it and wraps it
          ' again. Callers therefore see it behind the "clsDbPosReceipts.Update: Error updating
          ' record" prefix.
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' For example, @ReceiptSortOrder becomes "[ReceiptSortOrder] = @ReceiptSortOrder". Two
          ' parameters @ReceiptSortOrder and @ReceiptXslt give "SET [ReceiptSortOrder] =
          ' @ReceiptSortOrder, [ReceiptXslt] = @ReceiptXslt".
          aList.Add("[" & spParam.ParameterName.TrimStart("@"c) & "]" & " = " & spParam.ParameterName)
        Next
        ' An empty aspParams leaves nothing between SET and WHERE. The server rejects that
        ' statement, and the caller receives the wrapped ApplicationException.
        Dim strSqlCmd As String = _
            "UPDATE [PosReceipts] SET " & String.Join(", ", aList.ToArray) & _
            " WHERE [ReceiptName] = @ReceiptName"
        Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As New System.Data.SqlClient.SqlCommand(strSqlCmd, scConnection)
            scCommand.CommandTimeout = 60
            ' strReceiptName - StringColumn
            scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
            ' The caller's own SqlParameter objects are added, with their types and values
            ' unchanged. ADO.NET lets a parameter belong to only one command's collection, so the
            ' same instances cannot be passed to a second call while this command still holds
            ' them.
            scCommand.Parameters.AddRange(aspParams)
            scCommand.ExecuteNonQuery()
          End Using ' scCommand
          scConnection.Close()
        End Using ' scConnection
      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.Update: Error updating record in table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using ' objTrace
  End Sub ' Update

  ''' <summary>
  ''' Full update on the caller's open connection. Like the other caller-connection overloads, it
  ''' leaves the connection open and the affected-row count unchecked.
  ''' </summary>
  Friend Shared Sub Update(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal strReceiptName As String, ByVal intReceiptSortOrder As Integer, ByVal strReceiptXslt As String)
    Using objTrace As New TraceObject
      Try
        Dim strSqlCmd As String = _
            "UPDATE [PosReceipts] " & _
               "SET [ReceiptSortOrder] = @ReceiptSortOrder, " & _
                   "[ReceiptXslt] = @ReceiptXslt " & _
            "WHERE [ReceiptName] = @ReceiptName"
        Using scCommand As New System.Data.SqlClient.SqlCommand(strSqlCmd, scConnection)
          scCommand.CommandTimeout = 60
          ' strReceiptName - StringColumn
          scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
          ' intReceiptSortOrder - Int32Column
          scCommand.Parameters.Add("@ReceiptSortOrder", SqlDbType.Int).Value = intReceiptSortOrder
          ' strReceiptXslt - StringColumn
          scCommand.Parameters.Add("@ReceiptXslt", SqlDbType.VarChar).Value = strReceiptXslt
          scCommand.ExecuteNonQuery()
        End Using ' scCommand
      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.Update: Error updating record in table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using ' objTrace
  End Sub ' Update

  ''' <summary>
  ''' Row-based full update on the caller's open connection. No transaction is attached, so the
  ''' connection must have no pending local transaction.
  ''' </summary>
  Friend Shared Sub Update(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal drRow As clsDrPosReceipts)
    Using objTrace As New TraceObject
      Try
        Dim strSqlCmd As String = _
            "UPDATE [PosReceipts] " & _
               "SET [ReceiptSortOrder] = @ReceiptSortOrder, " & _
                   "[ReceiptXslt] = @ReceiptXslt " & _
            "WHERE [ReceiptName] = @ReceiptName"
        Using scCommand As New System.Data.SqlClient.SqlCommand(strSqlCmd, scConnection)
          scCommand.CommandTimeout = 60
          ' strReceiptName - StringColumn
          scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = drRow(FieldNameReceiptName)
          ' intReceiptSortOrder - Int32Column
          scCommand.Parameters.Add("@ReceiptSortOrder", SqlDbType.Int).Value = drRow(FieldNameReceiptSortOrder)
          ' strReceiptXslt - StringColumn
          scCommand.Parameters.Add("@ReceiptXslt", SqlDbType.VarChar).Value = drRow(FieldNameReceiptXslt)
          scCommand.ExecuteNonQuery()
        End Using ' scCommand
      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.Update: Error updating record in table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using ' objTrace
  End Sub ' Update

  ''' <summary>
  ''' Partial update on the caller's open connection. It builds the SET list the same way as the
  ''' self-connecting ParamArray overload, with the same '@' check and the same empty-list outcome.
  ''' </summary>
  Friend Shared Sub Update(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal strReceiptName As String, ByVal ParamArray aspParams As SqlParameter())
    Using objTrace As New TraceObject
      Try
        ' For code readability, assume all columns were supplied in aspParams, 
        ' because only the columns which will be updated should be in aspParams
        Dim aList As New List(Of String)
        For Each spParam As SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          aList.Add("[" & spParam.ParameterName.TrimStart("@"c) & "]" & " = " & spParam.ParameterName)
        Next
        Dim strSqlCmd As String = _
            "UPDATE [PosReceipts] SET " & String.Join(", ", aList.ToArray) & _
            " WHERE [ReceiptName] = @ReceiptName"
        ' Parameters are added only after the statement text is complete. A name rejected by the
        ' loop above therefore never reaches the command.
        Using scCommand As New System.Data.SqlClient.SqlCommand(strSqlCmd, scConnection)
          scCommand.CommandTimeout = 60
          ' strReceiptName - StringColumn
          scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
          scCommand.Parameters.AddRange(aspParams)
          scCommand.ExecuteNonQuery()
        End Using ' scCommand
      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.Update: Error updating record in table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using ' objTrace
  End Sub ' Update

  ''' <summary>
  ''' Full value update enlisted in the caller's transaction. Its effect becomes permanent only when
  ''' the caller commits.
  ''' </summary>
  Friend Shared Sub Update(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal strReceiptName As String, ByVal intReceiptSortOrder As Integer, ByVal strReceiptXslt As String)
    Using objTrace As New TraceObject
      Try
        Dim strSqlCmd As String = _
            "UPDATE [PosReceipts] " & _
               "SET [ReceiptSortOrder] = @ReceiptSortOrder, " & _
                   "[ReceiptXslt] = @ReceiptXslt " & _
            "WHERE [ReceiptName] = @ReceiptName"
        Using scCommand As New System.Data.SqlClient.SqlCommand(strSqlCmd, scConnection, stTransaction)
          scCommand.CommandTimeout = 60
          ' strReceiptName - StringColumn
          scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
          ' intReceiptSortOrder - Int32Column
          scCommand.Parameters.Add("@ReceiptSortOrder", SqlDbType.Int).Value = intReceiptSortOrder
          ' strReceiptXslt - StringColumn
          scCommand.Parameters.Add("@ReceiptXslt", SqlDbType.VarChar).Value = strReceiptXslt
          scCommand.ExecuteNonQuery()
        End Using ' scCommand
      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.Update: Error updating record in table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using ' objTrace
  End Sub ' Update

  ''' <summary>
  ''' Row-based full update enlisted in the caller's transaction, with commit left to the caller.
  ''' </summary>
  Friend Shared Sub Update(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal drRow As clsDrPosReceipts)
    Using objTrace As New TraceObject
      Try
        Dim strSqlCmd As String = _
            "UPDATE [PosReceipts] " & _
               "SET [ReceiptSortOrder] = @ReceiptSortOrder, " & _
                   "[ReceiptXslt] = @ReceiptXslt " & _
            "WHERE [ReceiptName] = @ReceiptName"
        Using scCommand As New System.Data.SqlClient.SqlCommand(strSqlCmd, scConnection, stTransaction)
          scCommand.CommandTimeout = 60
          ' strReceiptName - StringColumn
          scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = drRow(FieldNameReceiptName)
          ' intReceiptSortOrder - Int32Column
          scCommand.Parameters.Add("@ReceiptSortOrder", SqlDbType.Int).Value = drRow(FieldNameReceiptSortOrder)
          ' strReceiptXslt - StringColumn
          scCommand.Parameters.Add("@ReceiptXslt", SqlDbType.VarChar).Value = drRow(FieldNameReceiptXslt)
          scCommand.ExecuteNonQuery()
        End Using ' scCommand
      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.Update: Error updating record in table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using ' objTrace
  End Sub ' Update

  ''' <summary>
  ''' Partial update enlisted in the caller's transaction. This shape lets several column-subset
  ''' changes be committed or rolled back together.
  ''' </summary>
  Friend Shared Sub Update(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal strReceiptName As String, ByVal ParamArray aspParams As SqlParameter())
    Using objTrace As New TraceObject
      Try
        ' For code readability, assume all columns were supplied in aspParams, 
        ' because only the columns which will be updated should be in aspParams
        Dim aList As New List(Of String)
        For Each spParam As SqlParameter In aspParams
          ' As in the other ParamArray overloads, a bad name stops the call before any SQL is
          ' sent. The outer Catch turns it into the wrapped Update error.
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          aList.Add("[" & spParam.ParameterName.TrimStart("@"c) & "]" & " = " & spParam.ParameterName)
        Next
        Dim strSqlCmd As String = _
            "UPDATE [PosReceipts] SET " & String.Join(", ", aList.ToArray) & _
            " WHERE [ReceiptName] = @ReceiptName"
        ' Command bound to both the connection and the transaction, so it runs inside the caller's
        ' pending unit of work.
        Using scCommand As New System.Data.SqlClient.SqlCommand(strSqlCmd, scConnection, stTransaction)
          scCommand.CommandTimeout = 60
          ' strReceiptName - StringColumn
          scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
          scCommand.Parameters.AddRange(aspParams)
          scCommand.ExecuteNonQuery()
        End Using ' scCommand
      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.Update: Error updating record in table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using ' objTrace
  End Sub ' Update

  ''' <summary>
  ''' Reads the whole table and returns its first row as a clsDrPosReceipts, or Nothing when the
  ''' table is empty. Callers must check for Nothing before reading columns.
  ''' </summary>
  Friend Shared Function GetDataRow() As clsDrPosReceipts
    Using objTrace As New TraceObject
      Dim drRow As clsDrPosReceipts = Nothing
      Try
        ' There is no WHERE and no ORDER BY. When the table holds more than one receipt, SQL does
        ' not fix which row comes first, and every row is still transferred to fill the table.
        Dim strSqlCmd As String = _
            "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] " & _
            "FROM [PosReceipts]"
        Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As New System.Data.SqlClient.SqlCommand(strSqlCmd, scConnection)
            scCommand.CommandTimeout = 60
            ' The connection is opened explicitly before Fill. The adapter then leaves it open,
            ' and the Close below ends it.
            Using scAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
              Using dt As New clsDtPosReceipts
                ' The typed table clsDtPosReceipts is filled. The CType below works only if that
                ' table produces rows of type clsDrPosReceipts; otherwise the cast failure is
                ' wrapped like any other error.
                scAdapter.Fill(dt)
                ' With zero rows drRow stays Nothing, which is the documented empty result rather
                ' than an error. Only row 0 is kept and the rest are discarded.
                If dt.Rows.Count > 0 Then drRow = CType(dt.Rows(0), clsDrPosReceipts)
              End Using ' dt
            End Using ' scAdapter
          End Using ' scCommand
          scConnection.Close()
        End Using ' scConnection
      Catch exThreadAbort As Threading.ThreadAbortException
        objTrace.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        ' Failures in connecting, querying or casting all leave as one ApplicationException naming
        ' GetDataRow and the table. The original exception is kept as InnerException.
        Throw New ApplicationException("clsDbPosReceipts.GetDataRow: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
      End Try
      ' The return happens outside the Try, so it is reached only on success. It yields either the
      ' first row or Nothing.
      Return drRow
    End Using ' objTrace
  End Function ' GetDataRow

End Class ' clsDbPosReceipts
