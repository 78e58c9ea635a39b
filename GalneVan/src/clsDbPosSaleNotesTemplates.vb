' Reads and writes the two-column PosSaleNotesTemplates table through shared methods, with no
' instance state. Insert and Update come in three connection styles: one opens and closes its own
' connection from g_strConnectionString, one uses an open connection the caller passes in, and one
' also takes a caller transaction and enlists every command in it. Auto-key inserts leave out the
' ID column, then read @@Identity on the same connection and either return it or write it into the
' passed row. Manual-key inserts take the ID from the caller. Every method runs inside a
' TraceObject scope, reports failures to it, rethrows thread aborts unchanged and wraps any other
' error in an ApplicationException that keeps the original.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosSaleNotesTemplates

#Region "Field names and types"

  ''' <summary>
  ''' Each column is described by a name and a SqlDbType. The row-based overloads index drRow by
  ''' these names, so renaming a column means changing the constant here, not the indexers.
  ''' </summary>
  Public Const FieldNameSaleNotesTemplateID As String = "SaleNotesTemplateID"
  Public Const FieldTypeSaleNotesTemplateID As SqlDbType = SqlDbType.Int
  Public Const FieldNameSaleNotesTemplateText As String = "SaleNotesTemplateText"
  Public Const FieldTypeSaleNotesTemplateText As SqlDbType = SqlDbType.NVarChar

#End Region

#Region "Insert"

  ''' <summary>
  ''' Inserts a record to table "PosSaleNotesTemplates" using automatic values for key fields.
  ''' </summary>
  ''' <returns>Int32</returns>
  Friend Overloads Shared Function Insert(strSaleNotesTemplateText As String) As Int32
    ' The TraceObject scope wraps the whole method, so the Return below still runs inside it and
    ' is disposed after the value is chosen.
    Using objTrace As New TraceObject
      ' Declared outside the Try so the Return after End Try can read it. An exception always
      ' leaves through a Throw, so a failed insert never returns the default 0.
      Dim intSaleNotesTemplateID As Int32

      Try
        ' The key column is left out of the column list so the database supplies its value.
        Const strSql As String = "INSERT INTO [PosSaleNotesTemplates] ([SaleNotesTemplateText])" &
                                "" & " VALUES (@SaleNotesTemplateText)"

        ' A new connection is opened per call and disposed at End Using, so this insert cannot
        ' join any transaction the caller holds elsewhere.
        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using cmdCommand As New SqlCommand(strSql, scConnection)
            cmdCommand.CommandTimeout = 60
            cmdCommand.Parameters.Add("@SaleNotesTemplateText", SqlDbType.NVarChar).Value = strSaleNotesTemplateText
            cmdCommand.ExecuteNonQuery()
          End Using

          ' @@Identity is scoped to the session, so it must run on the same open connection right
          ' after the insert. On a fresh connection it would be NULL, CInt would throw, and the
          ' error would come back wrapped below.
          Using cmdCommand As New SqlCommand("SELECT @@Identity", scConnection)
            cmdCommand.CommandTimeout = 60
            intSaleNotesTemplateID = CInt(cmdCommand.ExecuteScalar)
          End Using
          ' The explicit Close comes before End Using disposes the connection. A connection that
          ' fails partway is still disposed by the Using.
          scConnection.Close()
        End Using
      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        ' The message adds the method and table to the original text, and the original exception
        ' is kept as InnerException so its stack and SQL error number survive.
        Throw New ApplicationException("clsDbPosSaleNotesTemplates.Insert: Error inserting record to table ""PosSaleNotesTemplates"": " & ex.Message, ex)
      End Try

      Return intSaleNotesTemplateID
    End Using
  End Function

  ''' <summary>
  ''' Inserts a record to table "PosSaleNotesTemplates" using manual values for key fields.
  ''' </summary>
  Friend Overloads Shared Sub Insert(intSaleNotesTemplateID As Int32, strSaleNotesTemplateText As String)
    ' The caller supplies the ID. If the key column is an identity column, SQL Server rejects an
    ' explicit value unless IDENTITY_INSERT is ON for this table in the session, and that error
    ' reaches the caller wrapped.
    Using objTrace As New TraceObject

      Try
        Const strSql As String = "INSERT INTO [PosSaleNotesTemplates] ([SaleNotesTemplateID], [SaleNotesTemplateText])" &
                                "" & " VALUES (@SaleNotesTemplateID, @SaleNotesTemplateText)"

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using cmdCommand As New SqlCommand(strSql, scConnection)
            cmdCommand.CommandTimeout = 60
            ' Parameters are typed explicitly, so the ID is sent as int and the text as nvarchar,
            ' and no type is inferred from the value.
            cmdCommand.Parameters.Add("@SaleNotesTemplateID", SqlDbType.Int).Value = intSaleNotesTemplateID
            cmdCommand.Parameters.Add("@SaleNotesTemplateText", SqlDbType.NVarChar).Value = strSaleNotesTemplateText
            cmdCommand.ExecuteNonQuery()
          End Using

          ' Nothing is read back, because the ID is already known to the caller.
          scConnection.Close()
        End Using
      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSaleNotesTemplates.Insert: Error inserting record to table ""PosSaleNotesTemplates"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Inserts a record to table "PosSaleNotesTemplates" using automatic values for key fields.
  ''' Identity field will be updated in DataRow passed in.
  ''' </summary>
  Friend Overloads Shared Sub InsertAutoKeys(drRow As clsDrPosSaleNotesTemplates)
    ' The text comes from the passed row and the generated key is written back into that same row,
    ' so the caller's row object is changed as a side effect.
    Using objTrace As New TraceObject

      Try
        Const strSql As String = "INSERT INTO [PosSaleNotesTemplates] ([SaleNotesTemplateText])" &
                                "" & " VALUES (@SaleNotesTemplateText)"

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using cmdCommand As New SqlCommand(strSql, scConnection)
            cmdCommand.CommandTimeout = 60
            ' The row value is passed as it is. A DBNull in the row becomes SQL NULL, and whether
            ' NULL is accepted depends on the column definition.
            cmdCommand.Parameters.Add("@SaleNotesTemplateText", SqlDbType.NVarChar).Value = drRow(FieldNameSaleNotesTemplateText)
            cmdCommand.ExecuteNonQuery()
          End Using

          Using cmdCommand As New SqlCommand("SELECT @@Identity", scConnection)
            cmdCommand.CommandTimeout = 60
            ' Unlike the Int32-returning overloads, there is no CInt here. Whatever ExecuteScalar
            ' returns goes straight into the row's ID column.
            drRow(FieldNameSaleNotesTemplateID) = cmdCommand.ExecuteScalar
          End Using
          scConnection.Close()
        End Using
      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSaleNotesTemplates.InsertAutoKeys: Error inserting record to table ""PosSaleNotesTemplates"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Inserts a record to table "PosSaleNotesTemplates" using manual values for key fields.
  ''' </summary>
  Friend Overloads Shared Sub InsertManualKeys(drRow As clsDrPosSaleNotesTemplates)
    ' The row must already hold both the ID and the text. Nothing is written back to the row.
    Using objTrace As New TraceObject

      Try
        Const strSql As String = "INSERT INTO [PosSaleNotesTemplates] ([SaleNotesTemplateID], [SaleNotesTemplateText])" &
                                "" & " VALUES (@SaleNotesTemplateID, @SaleNotesTemplateText)"

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using cmdCommand As New SqlCommand(strSql, scConnection)
            cmdCommand.CommandTimeout = 60
            ' The ID is taken from the row by column name, so a row whose ID is still unset sends
            ' whatever value that column holds.
            cmdCommand.Parameters.Add("@SaleNotesTemplateID", SqlDbType.Int).Value = drRow(FieldNameSaleNotesTemplateID)
            cmdCommand.Parameters.Add("@SaleNotesTemplateText", SqlDbType.NVarChar).Value = drRow(FieldNameSaleNotesTemplateText)
            cmdCommand.ExecuteNonQuery()
          End Using

          scConnection.Close()
        End Using
      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSaleNotesTemplates.Insert: Error inserting record to table ""PosSaleNotesTemplates"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Inserts a record to table "PosSaleNotesTemplates" using automatic values for key fields.
  ''' </summary>
  ''' <returns>Int32</returns>
  Friend Overloads Shared Function Insert(scConnection As SqlConnection, strSaleNotesTemplateText As String) As Int32
    ' The caller must pass a connection that is already open. It is neither opened nor closed
    ' here, so several calls can share one session. If that connection has a pending local
    ' transaction, SqlCommand refuses to run without it, so use the transaction overload instead.
    Using objTrace As New TraceObject
      Dim intSaleNotesTemplateID As Int32

      Try
        Const strSql As String = "INSERT INTO [PosSaleNotesTemplates] ([SaleNotesTemplateText])" &
                                "" & " VALUES (@SaleNotesTemplateText)"
        ' No Using wraps the connection, so disposing these commands leaves the caller's
        ' connection open.
        Using cmdCommand As New SqlCommand(strSql, scConnection)
          cmdCommand.CommandTimeout = 60
          cmdCommand.Parameters.Add("@SaleNotesTemplateText", SqlDbType.NVarChar).Value = strSaleNotesTemplateText
          cmdCommand.ExecuteNonQuery()
        End Using

        ' Because this runs on the caller's session right after the insert, @@Identity reflects
        ' this insert. Moving other inserts between the two commands would change the value read.
        Using cmdCommand As New SqlCommand("SELECT @@Identity", scConnection)
          cmdCommand.CommandTimeout = 60
          intSaleNotesTemplateID = CInt(cmdCommand.ExecuteScalar)
        End Using
      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSaleNotesTemplates.Insert: Error inserting record to table ""PosSaleNotesTemplates"": " & ex.Message, ex)
      End Try

      ' As in the self-connecting overload, a failure never reaches this Return.
      Return intSaleNotesTemplateID
    End Using
  End Function

  ''' <summary>
  ''' Inserts a record to table "PosSaleNotesTemplates" using manual values for key fields.
  ''' </summary>
  Friend Overloads Shared Sub Insert(scConnection As SqlConnection, intSaleNotesTemplateID As Int32, strSaleNotesTemplateText As String)
    ' Manual-key insert on the caller's open connection. The connection stays open when the method
    ' returns.
    Using objTrace As New TraceObject

      Try
        Const strSql As String = "INSERT INTO [PosSaleNotesTemplates] ([SaleNotesTemplateID], [SaleNotesTemplateText])" &
                                "" & " VALUES (@SaleNotesTemplateID, @SaleNotesTemplateText)"
        Using cmdCommand As New SqlCommand(strSql, scConnection)
          cmdCommand.CommandTimeout = 60
          ' The caller's ID is sent unchanged, with the same identity-column rule as the
          ' self-connecting manual insert.
          cmdCommand.Parameters.Add("@SaleNotesTemplateID", SqlDbType.Int).Value = intSaleNotesTemplateID
          cmdCommand.Parameters.Add("@SaleNotesTemplateText", SqlDbType.NVarChar).Value = strSaleNotesTemplateText
          cmdCommand.ExecuteNonQuery()
        End Using
      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSaleNotesTemplates.Insert: Error inserting record to table ""PosSaleNotesTemplates"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Inserts a record to table "PosSaleNotesTemplates" using automatic values for key fields.
  ''' Identity field will be updated in DataRow passed in.
  ''' </summary>
  Friend Overloads Shared Sub InsertAutoKeys(scConnection As SqlConnection, drRow As clsDrPosSaleNotesTemplates)
    ' Row-based auto-key insert on the caller's connection. The new key is written into drRow
    ' before returning.
    Using objTrace As New TraceObject

      Try
        Const strSql As String = "INSERT INTO [PosSaleNotesTemplates] ([SaleNotesTemplateText])" &
                                "" & " VALUES (@SaleNotesTemplateText)"
        Using cmdCommand As New SqlCommand(strSql, scConnection)
          cmdCommand.CommandTimeout = 60
          cmdCommand.Parameters.Add("@SaleNotesTemplateText", SqlDbType.NVarChar).Value = drRow(FieldNameSaleNotesTemplateText)
          cmdCommand.ExecuteNonQuery()
        End Using

        Using cmdCommand As New SqlCommand("SELECT @@Identity", scConnection)
          cmdCommand.CommandTimeout = 60
          ' The scalar goes into the row uncast, as in the self-connecting InsertAutoKeys.
          drRow(FieldNameSaleNotesTemplateID) = cmdCommand.ExecuteScalar
        End Using
      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSaleNotesTemplates.InsertAutoKeys: Error inserting record to table ""PosSaleNotesTemplates"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Inserts a record to table "PosSaleNotesTemplates" using manual values for key fields.
  ''' </summary>
  Friend Overloads Shared Sub InsertManualKeys(scConnection As SqlConnection, drRow As clsDrPosSaleNotesTemplates)
    ' Row-based manual-key insert on the caller's connection. It needs the row's ID and text
    ' columns filled in.
    Using objTrace As New TraceObject

      Try
        Const strSql As String = "INSERT INTO [PosSaleNotesTemplates] ([SaleNotesTemplateID], [SaleNotesTemplateText])" &
                                "" & " VALUES (@SaleNotesTemplateID, @SaleNotesTemplateText)"
        Using cmdCommand As New SqlCommand(strSql, scConnection)
          cmdCommand.CommandTimeout = 60
          ' The row values are bound the same way as in the self-connecting InsertManualKeys.
          cmdCommand.Parameters.Add("@SaleNotesTemplateID", SqlDbType.Int).Value = drRow(FieldNameSaleNotesTemplateID)
          cmdCommand.Parameters.Add("@SaleNotesTemplateText", SqlDbType.NVarChar).Value = drRow(FieldNameSaleNotesTemplateText)
          cmdCommand.ExecuteNonQuery()
        End Using
      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSaleNotesTemplates.Insert: Error inserting record to table ""PosSaleNotesTemplates"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Inserts a record to table "PosSaleNotesTemplates" using automatic values for key fields.
  ''' </summary>
  ''' <returns>Int32</returns>
  Friend Overloads Shared Function Insert(scConnection As SqlConnection, stTransaction As SqlTransaction, strSaleNotesTemplateText As String) As Int32
    ' Both commands are enlisted in stTransaction on scConnection, which must be the connection
    ' that owns it. The row becomes permanent only when the caller commits. If the caller rolls
    ' back, the returned ID points to no row, because SQL Server does not reuse identity values.
    Using objTrace As New TraceObject
      Dim intSaleNotesTemplateID As Int32

      Try
        Const strSql As String = "INSERT INTO [PosSaleNotesTemplates] ([SaleNotesTemplateText])" &
                                "" & " VALUES (@SaleNotesTemplateText)"
        ' Passing the transaction to the SqlCommand constructor sets Command.Transaction. Without
        ' it, SqlClient throws on a connection with a pending transaction.
        Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
          cmdCommand.CommandTimeout = 60
          cmdCommand.Parameters.Add("@SaleNotesTemplateText", SqlDbType.NVarChar).Value = strSaleNotesTemplateText
          cmdCommand.ExecuteNonQuery()
        End Using

        ' The identity query must be enlisted in the same transaction as the insert, or it fails
        ' for the same reason.
        Using cmdCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
          cmdCommand.CommandTimeout = 60
          ' The insert is still uncommitted here, so other sessions may be blocked from the new
          ' row until the caller ends the transaction.
          intSaleNotesTemplateID = CInt(cmdCommand.ExecuteScalar)
        End Using
      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSaleNotesTemplates.Insert: Error inserting record to table ""PosSaleNotesTemplates"": " & ex.Message, ex)
      End Try

      Return intSaleNotesTemplateID
    End Using
  End Function

  ''' <summary>
  ''' Inserts a record to table "PosSaleNotesTemplates" using manual values for key fields.
  ''' </summary>
  Friend Overloads Shared Sub Insert(scConnection As SqlConnection, stTransaction As SqlTransaction, intSaleNotesTemplateID As Int32, strSaleNotesTemplateText As String)
    ' Manual-key insert inside the caller's transaction. Commit and rollback are left entirely to
    ' the caller.
    Using objTrace As New TraceObject

      Try
        Const strSql As String = "INSERT INTO [PosSaleNotesTemplates] ([SaleNotesTemplateID], [SaleNotesTemplateText])" &
                                "" & " VALUES (@SaleNotesTemplateID, @SaleNotesTemplateText)"
        Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
          cmdCommand.CommandTimeout = 60
          ' On failure the exception is wrapped and thrown, but the transaction is not rolled back
          ' here.
          cmdCommand.Parameters.Add("@SaleNotesTemplateID", SqlDbType.Int).Value = intSaleNotesTemplateID
          cmdCommand.Parameters.Add("@SaleNotesTemplateText", SqlDbType.NVarChar).Value = strSaleNotesTemplateText
          cmdCommand.ExecuteNonQuery()
        End Using
      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSaleNotesTemplates.Insert: Error inserting record to table ""PosSaleNotesTemplates"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Inserts a record to table "PosSaleNotesTemplates" using automatic values for key fields.
  ''' Identity field will be updated in DataRow passed in.
  ''' </summary>
  Friend Overloads Shared Sub InsertAutoKeys(scConnection As SqlConnection, stTransaction As SqlTransaction, drRow As clsDrPosSaleNotesTemplates)
    ' Row-based auto-key insert inside the caller's transaction. On a later rollback the key
    ' written into drRow stays in the row even though no database row has it.
    Using objTrace As New TraceObject

      Try
        Const strSql As String = "INSERT INTO [PosSaleNotesTemplates] ([SaleNotesTemplateText])" &
                                "" & " VALUES (@SaleNotesTemplateText)"
        Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
          cmdCommand.CommandTimeout = 60
          cmdCommand.Parameters.Add("@SaleNotesTemplateText", SqlDbType.NVarChar).Value = drRow(FieldNameSaleNotesTemplateText)
          cmdCommand.ExecuteNonQuery()
        End Using

        Using cmdCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
          cmdCommand.CommandTimeout = 60
          ' The value is assigned uncast, as in the other InsertAutoKeys overloads.
          drRow(FieldNameSaleNotesTemplateID) = cmdCommand.ExecuteScalar
        End Using
      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSaleNotesTemplates.InsertAutoKeys: Error inserting record to table ""PosSaleNotesTemplates"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Inserts a record to table "PosSaleNotesTemplates" using manual values for key fields.
  ''' </summary>
  Friend Overloads Shared Sub InsertManualKeys(scConnection As SqlConnection, stTransaction As SqlTransaction, drRow As clsDrPosSaleNotesTemplates)
    ' Row-based manual-key insert inside the caller's transaction. It reads the ID and text from
    ' drRow and writes nothing back.
    Using objTrace As New TraceObject

      Try
        Const strSql As String = "INSERT INTO [PosSaleNotesTemplates] ([SaleNotesTemplateID], [SaleNotesTemplateText])" &
                                "" & " VALUES (@SaleNotesTemplateID, @SaleNotesTemplateText)"
        Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
          cmdCommand.CommandTimeout = 60
          ' Both values come from the row unchanged, so their types must suit the Int and NVarChar
          ' parameters declared here.
          cmdCommand.Parameters.Add("@SaleNotesTemplateID", SqlDbType.Int).Value = drRow(FieldNameSaleNotesTemplateID)
          cmdCommand.Parameters.Add("@SaleNotesTemplateText", SqlDbType.NVarChar).Value = drRow(FieldNameSaleNotesTemplateText)
          cmdCommand.ExecuteNonQuery()
        End Using
      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSaleNotesTemplates.Insert: Error inserting record to table ""PosSaleNotesTemplates"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

#End Region

#Region "Update"

  ''' <summary>
  ''' Updates matching record in table "PosSaleNotesTemplates".
  ''' </summary>
  Friend Shared Sub Update(intSaleNotesTemplateID As Int32, strSaleNotesTemplateText As String)
    ' Only the text is changed, on the row whose key equals the ID. If no row matches,
    ' ExecuteNonQuery affects 0 rows, and its result is discarded, so the caller gets no signal.
    Using objTrace As New TraceObject

      Try
        Const strSql As String = "UPDATE [PosSaleNotesTemplates] SET [SaleNotesTemplateText] = @SaleNotesTemplateText" &
                                "" & " WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using cmdCommand As New SqlCommand(strSql, scConnection)
            cmdCommand.CommandTimeout = 60
            ' The parameters are added in a different order from their use in the SQL. SqlClient
            ' binds them by name, so the order is irrelevant.
            cmdCommand.Parameters.Add("@SaleNotesTemplateID", SqlDbType.Int).Value = intSaleNotesTemplateID
            cmdCommand.Parameters.Add("@SaleNotesTemplateText", SqlDbType.NVarChar).Value = strSaleNotesTemplateText
            cmdCommand.ExecuteNonQuery()
          End Using

          ' The connection is closed explicitly on success. On failure the Using still disposes
          ' it.
          scConnection.Close()
        End Using
      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSaleNotesTemplates.Update: Error updating record in table ""PosSaleNotesTemplates"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Updates matching record in table "PosSaleNotesTemplates".
  ''' </summary>
  Friend Shared Sub Update(drRow As clsDrPosSaleNotesTemplates)
    ' The row's ID column selects the target record, and its text column supplies the new value.
    ' The ID itself is never updated.
    Using objTrace As New TraceObject

      Try
        Const strSql As String = "UPDATE [PosSaleNotesTemplates] SET [SaleNotesTemplateText] = @SaleNotesTemplateText" &
                                "" & " WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using cmdCommand As New SqlCommand(strSql, scConnection)
            cmdCommand.CommandTimeout = 60
            ' The same zero-rows-affected rule as the other Update holds: a row with an ID missing
            ' from the table changes nothing and raises nothing.
            cmdCommand.Parameters.Add("@SaleNotesTemplateID", SqlDbType.Int).Value = drRow(FieldNameSaleNotesTemplateID)
            cmdCommand.Parameters.Add("@SaleNotesTemplateText", SqlDbType.NVarChar).Value = drRow(FieldNameSaleNotesTemplateText)
            cmdCommand.ExecuteNonQuery()
          End Using

          scConnection.Close()
        End Using
      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSaleNotesTemplates.Update: Error updating record in table ""PosSaleNotesTemplates"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Updates matching record in table "PosSaleNotesTemplates".
  ''' </summary>
  Friend Shared Sub Update(intSaleNotesTemplateID As Int32, ParamArray aspParams() As SqlParameter)
    ' Updates any set of columns chosen by the caller. Each parameter name, without its leading @,
    ' is taken as the column it sets. For example, one parameter @SaleNotesTemplateText builds
    ' "UPDATE [PosSaleNotesTemplates] SET [SaleNotesTemplateText] = @SaleNotesTemplateText WHERE
    ' [SaleNotesTemplateID] = @SaleNotesTemplateID".
    Using objTrace As New TraceObject
      Dim strSql As String
      ' Collects one "[Column] = @Column" fragment per parameter, in the order the parameters were
      ' passed.
      Dim alstrFieldUpdates As New List(Of String)

      Try
        For Each spParam As SqlParameter In aspParams
          ' Names without a leading @ are rejected before any connection is opened. The throw is
          ' inside the Try, so it reaches the caller wrapped in the Update ApplicationException.
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' TrimStart with '@' removes every leading @ character to form the bracketed column
          ' name, while the SQL still refers to the parameter by its full name.
          alstrFieldUpdates.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
        Next

        ' With no parameters passed, the SET list is empty and the text becomes "SET  WHERE ...".
        ' The server rejects this, and the error arrives wrapped like any other.
        strSql = "UPDATE [PosSaleNotesTemplates] SET " & String.Join(", ", alstrFieldUpdates.ToArray) &
                                " WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using cmdCommand As New SqlCommand(strSql, scConnection)
            cmdCommand.CommandTimeout = 60
            ' The key parameter is added before the caller's parameters. A caller parameter also
            ' named @SaleNotesTemplateID would give the command two parameters with the same name.
            cmdCommand.Parameters.Add("@SaleNotesTemplateID", SqlDbType.Int).Value = intSaleNotesTemplateID
            ' The caller's SqlParameter objects are added themselves, not copies. A SqlParameter
            ' can belong to only one parameter collection, so passing the same objects to a second
            ' call throws.
            cmdCommand.Parameters.AddRange(aspParams)
            cmdCommand.ExecuteNonQuery()
          End Using

          scConnection.Close()
        End Using
      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSaleNotesTemplates.Update: Error updating record in table ""PosSaleNotesTemplates"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Updates matching record in table "PosSaleNotesTemplates".
  ''' </summary>
  Friend Shared Sub Update(scConnection As SqlConnection, intSaleNotesTemplateID As Int32, strSaleNotesTemplateText As String)
    ' Update on the caller's open connection, which is left open. Without a transaction argument
    ' it cannot run on a connection that has a pending local transaction.
    Using objTrace As New TraceObject

      Try
        Const strSql As String = "UPDATE [PosSaleNotesTemplates] SET [SaleNotesTemplateText] = @SaleNotesTemplateText" &
                                "" & " WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"
        Using cmdCommand As New SqlCommand(strSql, scConnection)
          cmdCommand.CommandTimeout = 60
          ' Binding is by name, as in the self-connecting Update, so the parameter order here does
          ' not need to match the SQL.
          cmdCommand.Parameters.Add("@SaleNotesTemplateID", SqlDbType.Int).Value = intSaleNotesTemplateID
          cmdCommand.Parameters.Add("@SaleNotesTemplateText", SqlDbType.NVarChar).Value = strSaleNotesTemplateText
          cmdCommand.ExecuteNonQuery()
        End Using
      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSaleNotesTemplates.Update: Error updating record in table ""PosSaleNotesTemplates"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Updates matching record in table "PosSaleNotesTemplates".
  ''' </summary>
  Friend Shared Sub Update(scConnection As SqlConnection, drRow As clsDrPosSaleNotesTemplates)
    ' Row-based update on the caller's connection. The row supplies both the key used in the WHERE
    ' clause and the new text.
    Using objTrace As New TraceObject

      Try
        Const strSql As String = "UPDATE [PosSaleNotesTemplates] SET [SaleNotesTemplateText] = @SaleNotesTemplateText" &
                                "" & " WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"
        Using cmdCommand As New SqlCommand(strSql, scConnection)
          cmdCommand.CommandTimeout = 60
          cmdCommand.Parameters.Add("@SaleNotesTemplateID", SqlDbType.Int).Value = drRow(FieldNameSaleNotesTemplateID)
          cmdCommand.Parameters.Add("@SaleNotesTemplateText", SqlDbType.NVarChar).Value = drRow(FieldNameSaleNotesTemplateText)
          ' The affected-row count is discarded here as well, so a missing ID passes silently.
          cmdCommand.ExecuteNonQuery()
        End Using
      Catch ex As Threading.ThreadAbortException
        objTrace.Exception(ex)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosSaleNotesTemplates.Update: Error updating record in table ""PosSaleNotesTemplates"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

#End Region

End Class
