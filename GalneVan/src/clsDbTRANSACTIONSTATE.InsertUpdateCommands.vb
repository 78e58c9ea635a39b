' Writes rows to the TRANSACTIONSTATE table through parameterised INSERT and UPDATE statements
' issued with SqlClient. The insert methods come in three groups by how the connection is
' supplied: some open and close their own connection from g_strConnectionString, some run on a
' caller's open connection, and some run on a caller's connection inside a caller's transaction.
' Within each group, one set lets the database assign fldTransactionStateID and reads it back with
' SELECT @@Identity on the same connection, and another writes a key the caller supplies; values
' come either from separate arguments or from a clsDrTRANSACTIONSTATE row. Both Update methods
' open their own connection and match the row by fldTransactionStateID. Every method runs inside a
' TraceObject, reports failures to its Exception method, rethrows thread aborts unchanged and
' wraps any other error in an ApplicationException.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbTRANSACTIONSTATE

  ' ''********************************************************************************************************************
  ' ''*  Function:    Insert
  ' ''*
  ' ''*  Parameters:  strfldTransactionStateDescription
  ' ''*               blnfldTransactionStateActive
  ' ''*
  ' ''*  Returns:     Long
  ' ''*
  ' ''*  Modification History:
  ' ''*
  ' ''*  Date          Description
  ' ''*  ========      ============================================================================
  ' ''*  20/05/2007    Changed to use datatype conversions rather than SQL wildcards.
  ' ''*                Updated error handling to new standard.
  ' ''********************************************************************************************************************
  Friend Shared Function Insert(ByVal strfldTransactionStateDescription As String, ByVal blnfldTransactionStateActive As Boolean) As Long

    ' The TraceObject is held in a Using block for the whole call, so it is disposed however the
    ' method exits, and both catch blocks report the exception to it before rethrowing.
    Using clsTrace As New TraceObject
      ' Stays 0 until the identity query succeeds, and is only returned on the success path
      ' because every failure below ends in a throw.
      Dim lngIdentity As Long

      Try
        Dim strSQL As String
        ' Only the description and active flag are listed, so fldTransactionStateID is left for
        ' the database to generate; the parameter names in the VALUES list must match the names
        ' added to the command below.
        strSQL = "INSERT INTO [TRANSACTIONSTATE] ([fldTransactionStateDescription], [fldTransactionStateActive])" & _
                 " VALUES (@fldTransactionStateDescription, @fldTransactionStateActive)"
        ' A new connection serves this call alone, so the insert and the identity query share one
        ' session, which @@Identity relies on.
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
            ' CommandTimeout is in seconds, so a statement running longer than 5 seconds fails
            ' with a SqlException that ends up wrapped in the ApplicationException below.
            scCommand.CommandTimeout = 5
            ' Parameters are typed with the class's FieldType constants rather than inferred from
            ' the .NET values, so SqlClient converts the String and Boolean arguments to those
            ' declared types.
            scCommand.Parameters.Add("@fldTransactionStateDescription", FieldTypefldTransactionStateDescription).Value = strfldTransactionStateDescription
            scCommand.Parameters.Add("@fldTransactionStateActive", FieldTypefldTransactionStateActive).Value = blnfldTransactionStateActive
            ' The affected-row count is not read; a failed insert shows up only as an exception.
            scCommand.ExecuteNonQuery()
          End Using

          ' SELECT @@Identity must run on the same open connection straight after the insert,
          ' because it reports the last identity value generated in that session; a separate
          ' connection would not see it.
          Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
            scCommand.CommandTimeout = 5
            ' @@Identity comes back as a decimal, which CType converts; for example a decimal 42
            ' becomes the Long 42. If no identity was generated the result is DBNull, the
            ' conversion throws InvalidCastException, and the caller gets the ApplicationException
            ' instead of a value.
            lngIdentity = CType(scCommand.ExecuteScalar, Long)
          End Using
          ' Close runs only on success; on an exception it is skipped and the End Using disposal
          ' closes the connection instead.
          scConnection.Close()
        End Using
      Catch ex As Threading.ThreadAbortException
        ' A thread abort is logged and rethrown with a bare Throw, so it keeps its type and stack
        ' trace and is not turned into an ApplicationException by the next catch.
        clsTrace.Exception(ex)
        Throw
      Catch ex As Exception
        ' Any other failure, whether from the connection, the SQL or the conversion, is logged and
        ' replaced by an ApplicationException that names the method and table and keeps the
        ' original as its inner exception.
        clsTrace.Exception(ex)
        Throw New ApplicationException("clsDbTRANSACTIONSTATE.Insert: Error inserting record to table ""TRANSACTIONSTATE"": " & ex.Message, ex)
      End Try

      ' The identity read back above is returned as the new row's fldTransactionStateID.
      Return lngIdentity
    End Using

  End Function

  ' ''********************************************************************************************************************
  ' ''*  Function:    Insert
  ' ''*
  ' ''*  Parameters:  lngfldTransactionStateID
  ' ''*               strfldTransactionStateDescription
  ' ''*               blnfldTransactionStateActive
  ' ''*
  ' ''*  Returns:     Nothing
  ' ''*
  ' ''*  Modification History:
  ' ''*
  ' ''*  Date          Description
  ' ''*  ========      ============================================================================
  ' ''*  20/05/2007    Changed to use datatype conversions rather than SQL wildcards.
  ' ''*                Updated error handling to new standard.
  ' ''********************************************************************************************************************
  Friend Shared Sub Insert(ByVal lngfldTransactionStateID As Long, ByVal strfldTransactionStateDescription As String, ByVal blnfldTransactionStateActive As Boolean)

    ' Same shape as the identity-returning Insert, but the caller chooses the key, so there is no
    ' read-back and nothing to return.
    Using clsTrace As New TraceObject

      Try
        Dim strSQL As String
        ' The key column is written explicitly; if it is an identity column, SQL Server rejects an
        ' explicit value unless IDENTITY_INSERT is on for the table, and that error arrives
        ' wrapped in the ApplicationException.
        strSQL = "INSERT INTO [TRANSACTIONSTATE] ([fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive])" & _
                 " VALUES (@fldTransactionStateID, @fldTransactionStateDescription, @fldTransactionStateActive)"
        ' The connection lives only for this statement, so the insert commits on its own and
        ' cannot be grouped with other writes; the overloads that take a SqlTransaction allow
        ' that.
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
            scCommand.CommandTimeout = 5
            ' SqlClient matches parameters by name, so the order of these Add calls does not have
            ' to follow the column list in the SQL text.
            scCommand.Parameters.Add("@fldTransactionStateID", FieldTypefldTransactionStateID).Value = lngfldTransactionStateID
            scCommand.Parameters.Add("@fldTransactionStateDescription", FieldTypefldTransactionStateDescription).Value = strfldTransactionStateDescription
            scCommand.Parameters.Add("@fldTransactionStateActive", FieldTypefldTransactionStateActive).Value = blnfldTransactionStateActive
            ' A duplicate key raises a SqlException here, which the general catch below wraps.
            scCommand.ExecuteNonQuery()
          End Using
          ' Explicit close on success only; disposal at End Using covers the failure path.
          scConnection.Close()
        End Using
      Catch ex As Threading.ThreadAbortException
        ' Thread aborts are logged and passed through unwrapped.
        clsTrace.Exception(ex)
        Throw
      Catch ex As Exception
        ' Other failures are logged and wrapped, with the original kept as the inner exception.
        clsTrace.Exception(ex)
        Throw New ApplicationException("clsDbTRANSACTIONSTATE.Insert: Error inserting record to table ""TRANSACTIONSTATE"": " & ex.Message, ex)
      End Try

    End Using

  End Sub

  ' ''********************************************************************************************************************
  ' ''*  Function:    InsertAutoKeys
  ' ''*
  ' ''*  Parameters:  drRow As clsDrTRANSACTIONSTATE
  ' ''*
  ' ''*  Returns:     Nothing
  ' ''*
  ' ''*  Modification History:
  ' ''*
  ' ''*  Date          Description
  ' ''*  ========      ============================================================================
  ' ''*  20/05/2007    Changed to use datatype conversions rather than SQL wildcards.
  ' ''*                Updated error handling to new standard.
  ' ''*  23/02/2011    Used the TraceObject to ensure that all threads and connections are 
  ' ''*                closed.
  ' ''********************************************************************************************************************
  Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDrTRANSACTIONSTATE)

    ' Reads the values from the supplied row and writes the generated key back into that same row,
    ' so the caller's drRow object is changed by this call.
    Using clsTrace = New TraceObject

      Try
        Dim strCommandText As String
        ' As in the identity-returning Insert, the key column is left out so the database
        ' generates it.
        strCommandText = _
                 "INSERT INTO [TRANSACTIONSTATE] ([fldTransactionStateDescription], [fldTransactionStateActive])" & _
                 " VALUES (@fldTransactionStateDescription, @fldTransactionStateActive)"
        ' Own connection, opened here and disposed at End Using, shared by the insert and the
        ' identity query.
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As New SqlClient.SqlCommand(strCommandText, scConnection)
            scCommand.CommandTimeout = 5
            ' Each value is read from drRow by the column name in the FieldName constant and
            ' passed as an Object; if the row holds DBNull for a column, the parameter sends a
            ' database NULL.
            scCommand.Parameters.Add("@fldTransactionStateDescription", FieldTypefldTransactionStateDescription).Value = drRow(FieldNamefldTransactionStateDescription)
            scCommand.Parameters.Add("@fldTransactionStateActive", FieldTypefldTransactionStateActive).Value = drRow(FieldNamefldTransactionStateActive)
            ' Runs the insert; the row count is not checked.
            scCommand.ExecuteNonQuery()
          End Using

          ' The identity query reuses the insert's connection because @@Identity is tracked per
          ' session.
          Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
            scCommand.CommandTimeout = 5
            ' No conversion happens here: the object returned by ExecuteScalar, for example a
            ' decimal 42, is assigned to the row's ID column as it stands.
            drRow(FieldNamefldTransactionStateID) = scCommand.ExecuteScalar
          End Using
          ' If the identity query fails, the record is already stored in the database but drRow
          ' keeps its old ID, since the assignment above never ran.
          scConnection.Close()
        End Using
      Catch ex As Threading.ThreadAbortException
        ' Thread aborts are logged and rethrown unchanged.
        clsTrace.Exception(ex)
        Throw
      Catch ex As Exception
        ' Other failures are logged and wrapped with the method name, table name and original
        ' message.
        clsTrace.Exception(ex)
        Throw New ApplicationException("clsDbTRANSACTIONSTATE.InsertAutoKeys: Error inserting record to table ""TRANSACTIONSTATE"": " & ex.Message, ex)
      End Try

    End Using

  End Sub

  ' ''********************************************************************************************************************
  ' ''*  Function:    InsertManualKeys
  ' ''*
  ' ''*  Parameters:  drRow As clsDrTRANSACTIONSTATE
  ' ''*
  ' ''*  Returns:     Nothing
  ' ''*
  ' ''*  Modification History:
  ' ''*
  ' ''*  Date          Description
  ' ''*  ========      ============================================================================
  ' ''*  20/05/2007    Changed to use datatype conversions rather than SQL wildcards.
  ' ''*                Updated error handling to new standard.
  ' ''*  23/02/2011    Used the TraceObject to ensure that all threads and connections are 
  ' ''*                closed.
  ' ''********************************************************************************************************************
  Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrTRANSACTIONSTATE)

    ' For rows whose key is already set: the ID is read from drRow along with the other values,
    ' and drRow is only read, never changed.
    Using clsTrace = New TraceObject

      Try
        Dim strCommandText As String
        strCommandText = _
                 "INSERT INTO [TRANSACTIONSTATE] ([fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive])" & _
                 " VALUES (@fldTransactionStateID, @fldTransactionStateDescription, @fldTransactionStateActive)"
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
          ' Own connection for this single statement, so the insert commits on its own.
          scConnection.Open()
          Using scCommand As New SqlClient.SqlCommand(strCommandText, scConnection)
            scCommand.CommandTimeout = 5
            ' The ID must already be in drRow before the call; whatever the row holds for that
            ' column is what the database receives.
            scCommand.Parameters.Add("@fldTransactionStateID", FieldTypefldTransactionStateID).Value = drRow(FieldNamefldTransactionStateID)
            scCommand.Parameters.Add("@fldTransactionStateDescription", FieldTypefldTransactionStateDescription).Value = drRow(FieldNamefldTransactionStateDescription)
            scCommand.Parameters.Add("@fldTransactionStateActive", FieldTypefldTransactionStateActive).Value = drRow(FieldNamefldTransactionStateActive)
            ' A key that already exists in the table makes this throw, and the catch below wraps
            ' the error.
            scCommand.ExecuteNonQuery()
          End Using
          ' Close on success; End Using disposes the connection on failure.
          scConnection.Close()
        End Using
      Catch ex As Threading.ThreadAbortException
        ' Thread aborts are logged and pass through unwrapped.
        clsTrace.Exception(ex)
        Throw
      Catch ex As Exception
        ' Other errors are logged and wrapped, keeping the original as the inner exception.
        clsTrace.Exception(ex)
        Throw New ApplicationException("clsDbTRANSACTIONSTATE.Insert: Error inserting record to table ""TRANSACTIONSTATE"": " & ex.Message, ex)
      End Try

    End Using

  End Sub

  ' ''********************************************************************************************************************
  ' ''*  Function:    Insert
  ' ''*
  ' ''*  Parameters:  scConnection
  ' ''*               strfldTransactionStateDescription
  ' ''*               blnfldTransactionStateActive
  ' ''*
  ' ''*  Returns:     Long
  ' ''*
  ' ''*  Modification History:
  ' ''*
  ' ''*  Date          Description
  ' ''*  ========      ============================================================================
  ' ''*  20/05/2007    Changed to use datatype conversions rather than SQL wildcards.
  ' ''*                Updated error handling to new standard.
  ' ''*  23/02/2011    Used the TraceObject to ensure that all threads and connections are 
  ' ''*                closed.
  ' ''********************************************************************************************************************
  Friend Shared Function Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal strfldTransactionStateDescription As String, ByVal blnfldTransactionStateActive As Boolean) As Long

    ' Runs on a connection the caller owns: it is neither opened nor closed here, so it must
    ' already be open when called and stays open afterwards for further work.
    Using clsTrace As New TraceObject
      Dim lngIdentity As Long

      Try
        Dim strSQL As String
        ' Same column list as the other identity-returning inserts, leaving the key to the
        ' database.
        strSQL = "INSERT INTO [TRANSACTIONSTATE] ([fldTransactionStateDescription], [fldTransactionStateActive])" & _
                 " VALUES (@fldTransactionStateDescription, @fldTransactionStateActive)"
        ' SqlClient requires an open connection, so a closed one makes ExecuteNonQuery throw
        ' InvalidOperationException; it also throws if the connection has a pending local
        ' transaction, because this command has no Transaction set.
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 5
          scCommand.Parameters.Add("@fldTransactionStateDescription", FieldTypefldTransactionStateDescription).Value = strfldTransactionStateDescription
          scCommand.Parameters.Add("@fldTransactionStateActive", FieldTypefldTransactionStateActive).Value = blnfldTransactionStateActive
          scCommand.ExecuteNonQuery()
        End Using

        ' @@Identity here reflects this insert because the two commands run back to back on the
        ' same connection with nothing between them.
        Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
          scCommand.CommandTimeout = 5
          ' Decimal-to-Long conversion as in the other identity-returning Insert; a DBNull result
          ' throws and is wrapped below.
          lngIdentity = CType(scCommand.ExecuteScalar, Long)
        End Using
      Catch ex As Threading.ThreadAbortException
        ' Thread aborts are logged and rethrown with their type intact.
        clsTrace.Exception(ex)
        Throw
      Catch ex As Exception
        ' Other errors are logged and wrapped; the caller's connection is left as it was, open,
        ' for the caller to handle.
        clsTrace.Exception(ex)
        Throw New ApplicationException("clsDbTRANSACTIONSTATE.Insert: Error inserting record to table ""TRANSACTIONSTATE"": " & ex.Message, ex)
      End Try

      ' Returns the generated key read on the caller's connection.
      Return lngIdentity
    End Using

  End Function

  ' ''********************************************************************************************************************
  ' ''*  Function:    Insert
  ' ''*
  ' ''*  Parameters:  scConnection
  ' ''*               lngfldTransactionStateID
  ' ''*               strfldTransactionStateDescription
  ' ''*               blnfldTransactionStateActive
  ' ''*
  ' ''*  Returns:     Nothing
  ' ''*
  ' ''*  Modification History:
  ' ''*
  ' ''*  Date          Description
  ' ''*  ========      ============================================================================
  ' ''*  20/05/2007    Changed to use datatype conversions rather than SQL wildcards.
  ' ''*                Updated error handling to new standard.
  ' ''*  23/02/2011    Used the TraceObject to ensure that all threads and connections are 
  ' ''*                closed.
  ' ''********************************************************************************************************************
  Friend Shared Sub Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldTransactionStateID As Long, ByVal strfldTransactionStateDescription As String, ByVal blnfldTransactionStateActive As Boolean)

    ' Caller-owned connection with a caller-supplied key: one INSERT, no read-back and no closing
    ' of the connection.
    Using clsTrace As New TraceObject

      Try
        Dim strSQL As String
        strSQL = "INSERT INTO [TRANSACTIONSTATE] ([fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive])" & _
                 " VALUES (@fldTransactionStateID, @fldTransactionStateDescription, @fldTransactionStateActive)"
        ' The connection must be open and must not be inside a pending local transaction, or
        ' SqlClient refuses to run the command.
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 5
          ' The caller's key is bound as typed by FieldTypefldTransactionStateID.
          scCommand.Parameters.Add("@fldTransactionStateID", FieldTypefldTransactionStateID).Value = lngfldTransactionStateID
          scCommand.Parameters.Add("@fldTransactionStateDescription", FieldTypefldTransactionStateDescription).Value = strfldTransactionStateDescription
          scCommand.Parameters.Add("@fldTransactionStateActive", FieldTypefldTransactionStateActive).Value = blnfldTransactionStateActive
          ' A duplicate or rejected key surfaces here as a SqlException.
          scCommand.ExecuteNonQuery()
        End Using
      Catch ex As Threading.ThreadAbortException
        ' Thread aborts are logged and rethrown unchanged.
        clsTrace.Exception(ex)
        Throw
      Catch ex As Exception
        ' Other errors are logged and wrapped in an ApplicationException.
        clsTrace.Exception(ex)
        Throw New ApplicationException("clsDbTRANSACTIONSTATE.Insert: Error inserting record to table ""TRANSACTIONSTATE"": " & ex.Message, ex)
      End Try

    End Using

  End Sub

  ' ''********************************************************************************************************************
  ' ''*  Function:    InsertAutoKeys
  ' ''*
  ' ''*  Parameters:  scConnection
  ' ''*               drRow As clsDrTRANSACTIONSTATE
  ' ''*
  ' ''*  Returns:     Nothing
  ' ''*
  ' ''*  Modification History:
  ' ''*
  ' ''*  Date          Description
  ' ''*  ========      ============================================================================
  ' ''*  20/05/2007    Changed to use datatype conversions rather than SQL wildcards.
  ' ''*                Updated error handling to new standard.
  ' ''*  23/02/2011    Used the TraceObject to ensure that all threads and connections are 
  ' ''*                closed.
  ' ''********************************************************************************************************************
  Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlClient.SqlConnection, ByVal drRow As clsDrTRANSACTIONSTATE)

    ' Combines the caller's connection with writing the generated key back into drRow, so both the
    ' connection and the row belong to the caller.
    Using clsTrace = New TraceObject

      Try
        Dim strCommandText As String
        strCommandText = _
               "INSERT INTO [TRANSACTIONSTATE] ([fldTransactionStateDescription], [fldTransactionStateActive])" & _
               " VALUES (@fldTransactionStateDescription, @fldTransactionStateActive)"
        ' Nothing here opens or closes the connection; it must be open and free of a pending local
        ' transaction.
        Using scCommand As New SqlClient.SqlCommand(strCommandText, scConnection)
          scCommand.CommandTimeout = 5
          ' Values come from drRow by column name, so a DBNull in the row is sent as NULL.
          scCommand.Parameters.Add("@fldTransactionStateDescription", FieldTypefldTransactionStateDescription).Value = drRow(FieldNamefldTransactionStateDescription)
          scCommand.Parameters.Add("@fldTransactionStateActive", FieldTypefldTransactionStateActive).Value = drRow(FieldNamefldTransactionStateActive)
          scCommand.ExecuteNonQuery()
        End Using

        ' Must run on the same connection straight after the insert for @@Identity to return this
        ' insert's key.
        Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
          scCommand.CommandTimeout = 5
          ' The raw scalar is stored in the row without conversion; if this step fails, the record
          ' exists in the database but drRow keeps its previous ID.
          drRow(FieldNamefldTransactionStateID) = scCommand.ExecuteScalar
        End Using
      Catch ex As Threading.ThreadAbortException
        ' Thread aborts are logged and rethrown.
        clsTrace.Exception(ex)
        Throw
      Catch ex As Exception
        ' Other errors are logged and wrapped with the method and table name.
        clsTrace.Exception(ex)
        Throw New ApplicationException("clsDbTRANSACTIONSTATE.InsertAutoKeys: Error inserting record to table ""TRANSACTIONSTATE"": " & ex.Message, ex)
      End Try

    End Using

  End Sub

  ' ''********************************************************************************************************************
  ' ''*  Function:    InsertManualKeys
  ' ''*
  ' ''*  Parameters:  scConnection
  ' ''*               drRow As clsDrTRANSACTIONSTATE
  ' ''*
  ' ''*  Returns:     Nothing
  ' ''*
  ' ''*  Modification History:
  ' ''*
  ' ''*  Date          Description
  ' ''*  ========      ============================================================================
  ' ''*  20/05/2007    Changed to use datatype conversions rather than SQL wildcards.
  ' ''*                Updated error handling to new standard.
  ' ''*  23/02/2011    Used the TraceObject to ensure that all threads and connections are 
  ' ''*                closed.
  ' ''********************************************************************************************************************
  Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlClient.SqlConnection, ByVal drRow As clsDrTRANSACTIONSTATE)

    ' Writes a row whose key is already set, on the caller's connection; drRow is read but not
    ' changed.
    Using clsTrace = New TraceObject

      Try
        Dim strCommandText As String
        strCommandText = _
                 "INSERT INTO [TRANSACTIONSTATE] ([fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive])" & _
                 " VALUES (@fldTransactionStateID, @fldTransactionStateDescription, @fldTransactionStateActive)"
        ' The caller's connection is used as is and left open afterwards.
        Using scCommand As New SqlClient.SqlCommand(strCommandText, scConnection)
          scCommand.CommandTimeout = 5
          ' The key is taken from drRow and must be set before the call.
          scCommand.Parameters.Add("@fldTransactionStateID", FieldTypefldTransactionStateID).Value = drRow(FieldNamefldTransactionStateID)
          scCommand.Parameters.Add("@fldTransactionStateDescription", FieldTypefldTransactionStateDescription).Value = drRow(FieldNamefldTransactionStateDescription)
          scCommand.Parameters.Add("@fldTransactionStateActive", FieldTypefldTransactionStateActive).Value = drRow(FieldNamefldTransactionStateActive)
          ' Single insert with no read-back; the row count is discarded.
          scCommand.ExecuteNonQuery()
        End Using
      Catch ex As Threading.ThreadAbortException
        ' Thread aborts are logged and rethrown unchanged.
        clsTrace.Exception(ex)
        Throw
      Catch ex As Exception
        ' Other errors are logged and wrapped in an ApplicationException.
        clsTrace.Exception(ex)
        Throw New ApplicationException("clsDbTRANSACTIONSTATE.Insert: Error inserting record to table ""TRANSACTIONSTATE"": " & ex.Message, ex)
      End Try

    End Using

  End Sub

  ' ''********************************************************************************************************************
  ' ''*  Function:    Insert
  ' ''*
  ' ''*  Parameters:  scConnection
  ' ''*               stTransaction
  ' ''*               strfldTransactionStateDescription
  ' ''*               blnfldTransactionStateActive
  ' ''*
  ' ''*  Returns:     Long
  ' ''*
  ' ''*  Modification History:
  ' ''*
  ' ''*  Date          Description
  ' ''*  ========      ============================================================================
  ' ''*  20/05/2007    Changed to use datatype conversions rather than SQL wildcards.
  ' ''*                Updated error handling to new standard.
  ' ''*  23/02/2011    Used the TraceObject to ensure that all threads and connections are 
  ' ''*                closed.
  ' ''********************************************************************************************************************
  Friend Shared Function Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal strfldTransactionStateDescription As String, ByVal blnfldTransactionStateActive As Boolean) As Long

    ' Runs on the caller's open connection inside the caller's transaction, so the insert commits
    ' or rolls back with the caller's other work; this method does neither.
    Using clsTrace As New TraceObject
      Dim lngIdentity As Long

      Try
        Dim strSQL As String
        strSQL = "INSERT INTO [TRANSACTIONSTATE] ([fldTransactionStateDescription], [fldTransactionStateActive])" & _
                 " VALUES (@fldTransactionStateDescription, @fldTransactionStateActive)"
        ' The transaction is attached to the command, and SqlClient throws if it does not belong
        ' to scConnection or if it has already been committed or rolled back.
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          scCommand.CommandTimeout = 5
          scCommand.Parameters.Add("@fldTransactionStateDescription", FieldTypefldTransactionStateDescription).Value = strfldTransactionStateDescription
          scCommand.Parameters.Add("@fldTransactionStateActive", FieldTypefldTransactionStateActive).Value = blnfldTransactionStateActive
          scCommand.ExecuteNonQuery()
        End Using

        ' The identity query joins the same transaction and returns the new key before any commit;
        ' if the caller later rolls back, that key no longer names a stored row.
        Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection, stTransaction)
          scCommand.CommandTimeout = 5
          ' The decimal from @@Identity is converted to Long; for example 42 becomes 42L, and a
          ' DBNull result throws and is wrapped.
          lngIdentity = CType(scCommand.ExecuteScalar, Long)
        End Using
      Catch ex As Threading.ThreadAbortException
        ' Thread aborts are logged and rethrown unchanged; the transaction is left for the caller
        ' to roll back.
        clsTrace.Exception(ex)
        Throw
      Catch ex As Exception
        ' Other errors are logged and wrapped, and the transaction stays open for the caller to
        ' resolve.
        clsTrace.Exception(ex)
        Throw New ApplicationException("clsDbTRANSACTIONSTATE.Insert: Error inserting record to table ""TRANSACTIONSTATE"": " & ex.Message, ex)
      End Try

      ' The key is returned even though the caller has not yet committed.
      Return lngIdentity
    End Using

  End Function

  ' ''********************************************************************************************************************
  ' ''*  Function:    Insert
  ' ''*
  ' ''*  Parameters:  scConnection
  ' ''*               stTransaction
  ' ''*               lngfldTransactionStateID
  ' ''*               strfldTransactionStateDescription
  ' ''*               blnfldTransactionStateActive
  ' ''*
  ' ''*  Returns:     Nothing
  ' ''*
  ' ''*  Modification History:
  ' ''*
  ' ''*  Date          Description
  ' ''*  ========      ============================================================================
  ' ''*  20/05/2007    Changed to use datatype conversions rather than SQL wildcards.
  ' ''*                Updated error handling to new standard.
  ' ''*  23/02/2011    Used the TraceObject to ensure that all threads and connections are 
  ' ''*                closed.
  ' ''********************************************************************************************************************
  Friend Shared Sub Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldTransactionStateID As Long, ByVal strfldTransactionStateDescription As String, ByVal blnfldTransactionStateActive As Boolean)

    ' Caller's connection, transaction and key: one INSERT enlisted in the transaction, with no
    ' read-back.
    Using clsTrace As New TraceObject

      Try
        Dim strSQL As String
        strSQL = "INSERT INTO [TRANSACTIONSTATE] ([fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive])" & _
                 " VALUES (@fldTransactionStateID, @fldTransactionStateDescription, @fldTransactionStateActive)"
        ' Passing the transaction is what lets this run on a connection that has a pending local
        ' transaction.
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
          scCommand.CommandTimeout = 5
          ' The key is the caller's value, typed by the class's FieldType constant.
          scCommand.Parameters.Add("@fldTransactionStateID", FieldTypefldTransactionStateID).Value = lngfldTransactionStateID
          scCommand.Parameters.Add("@fldTransactionStateDescription", FieldTypefldTransactionStateDescription).Value = strfldTransactionStateDescription
          scCommand.Parameters.Add("@fldTransactionStateActive", FieldTypefldTransactionStateActive).Value = blnfldTransactionStateActive
          ' A duplicate key fails here; rolling back the transaction after that is left to the
          ' caller.
          scCommand.ExecuteNonQuery()
        End Using
      Catch ex As Threading.ThreadAbortException
        ' Thread aborts are logged and rethrown.
        clsTrace.Exception(ex)
        Throw
      Catch ex As Exception
        ' Other errors are logged and wrapped with the original kept as the inner exception.
        clsTrace.Exception(ex)
        Throw New ApplicationException("clsDbTRANSACTIONSTATE.Insert: Error inserting record to table ""TRANSACTIONSTATE"": " & ex.Message, ex)
      End Try

    End Using

  End Sub

  ' ''********************************************************************************************************************
  ' ''*  Function:    InsertAutoKeys
  ' ''*
  ' ''*  Parameters:  scConnection
  ' ''*               stTransaction
  ' ''*               drRow As clsDrTRANSACTIONSTATE
  ' ''*
  ' ''*  Returns:     Nothing
  ' ''*
  ' ''*  Modification History:
  ' ''*
  ' ''*  Date          Description
  ' ''*  ========      ============================================================================
  ' ''*  20/05/2007    Changed to use datatype conversions rather than SQL wildcards.
  ' ''*                Updated error handling to new standard.
  ' ''*  23/02/2011    Used the TraceObject to ensure that all threads and connections are 
  ' ''*                closed.
  ' ''********************************************************************************************************************
  Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal drRow As clsDrTRANSACTIONSTATE)

    ' Inserts from drRow inside the caller's transaction and writes the generated key back into
    ' drRow.
    Using clsTrace = New TraceObject

      Try
        Dim strCommandText As String
        strCommandText = _
               "INSERT INTO [TRANSACTIONSTATE] ([fldTransactionStateDescription], [fldTransactionStateActive])" & _
               " VALUES (@fldTransactionStateDescription, @fldTransactionStateActive)"
        ' Enlisted in the caller's transaction; the connection must be the one that transaction
        ' was started on.
        Using scCommand As New SqlClient.SqlCommand(strCommandText, scConnection, stTransaction)
          scCommand.CommandTimeout = 5
          ' Values come from drRow by column name.
          scCommand.Parameters.Add("@fldTransactionStateDescription", FieldTypefldTransactionStateDescription).Value = drRow(FieldNamefldTransactionStateDescription)
          scCommand.Parameters.Add("@fldTransactionStateActive", FieldTypefldTransactionStateActive).Value = drRow(FieldNamefldTransactionStateActive)
          scCommand.ExecuteNonQuery()
        End Using

        ' Same connection and transaction as the insert, so @@Identity sees the uncommitted row's
        ' key.
        Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection, stTransaction)
          scCommand.CommandTimeout = 5
          ' drRow gets the new key before the caller commits; after a rollback the row still holds
          ' that ID although no stored record has it.
          drRow(FieldNamefldTransactionStateID) = scCommand.ExecuteScalar
        End Using
      Catch ex As Threading.ThreadAbortException
        ' Thread aborts are logged and rethrown unchanged.
        clsTrace.Exception(ex)
        Throw
      Catch ex As Exception
        ' Other errors are logged and wrapped; the transaction is left for the caller to roll
        ' back.
        clsTrace.Exception(ex)
        Throw New ApplicationException("clsDbTRANSACTIONSTATE.InsertAutoKeys: Error inserting record to table ""TRANSACTIONSTATE"": " & ex.Message, ex)
      End Try

    End Using

  End Sub

  ' ''********************************************************************************************************************
  ' ''*  Function:    InsertManualKeys
  ' ''*
  ' ''*  Parameters:  scConnection
  ' ''*               stTransaction
  ' ''*               drRow As clsDrTRANSACTIONSTATE
  ' ''*
  ' ''*  Returns:     Nothing
  ' ''*
  ' ''*  Modification History:
  ' ''*
  ' ''*  Date          Description
  ' ''*  ========      ============================================================================
  ' ''*  20/05/2007    Changed to use datatype conversions rather than SQL wildcards.
  ' ''*                Updated error handling to new standard.
  ' ''*  23/02/2011    Used the TraceObject to ensure that all threads and connections are 
  ' ''*                closed.
  ' ''********************************************************************************************************************
  Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal drRow As clsDrTRANSACTIONSTATE)

    ' Inserts a row with a key already set in drRow, inside the caller's transaction; drRow is
    ' only read.
    Using clsTrace = New TraceObject

      Try
        Dim strCommandText As String
        strCommandText = _
                 "INSERT INTO [TRANSACTIONSTATE] ([fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive])" & _
                 " VALUES (@fldTransactionStateID, @fldTransactionStateDescription, @fldTransactionStateActive)"
        ' The command joins the caller's transaction, so the row is visible to others only once
        ' the caller commits.
        Using scCommand As New SqlClient.SqlCommand(strCommandText, scConnection, stTransaction)
          scCommand.CommandTimeout = 5
          ' The key comes from drRow and must be filled in before the call.
          scCommand.Parameters.Add("@fldTransactionStateID", FieldTypefldTransactionStateID).Value = drRow(FieldNamefldTransactionStateID)
          scCommand.Parameters.Add("@fldTransactionStateDescription", FieldTypefldTransactionStateDescription).Value = drRow(FieldNamefldTransactionStateDescription)
          scCommand.Parameters.Add("@fldTransactionStateActive", FieldTypefldTransactionStateActive).Value = drRow(FieldNamefldTransactionStateActive)
          ' Single enlisted insert with no row-count check.
          scCommand.ExecuteNonQuery()
        End Using
      Catch ex As Threading.ThreadAbortException
        ' Thread aborts are logged and rethrown.
        clsTrace.Exception(ex)
        Throw
      Catch ex As Exception
        ' Other errors are logged and wrapped; the transaction is left open for the caller.
        clsTrace.Exception(ex)
        Throw New ApplicationException("clsDbTRANSACTIONSTATE.Insert: Error inserting record to table ""TRANSACTIONSTATE"": " & ex.Message, ex)
      End Try

    End Using

  End Sub

  ' ''********************************************************************************************************************
  ' ''*  Function:    Update
  ' ''*
  ' ''*  Parameters:  lngfldTransactionStateID
  ' ''*               strfldTransactionStateDescription
  ' ''*               blnfldTransactionStateActive
  ' ''*
  ' ''*  Returns:     Nothing
  ' ''*
  ' ''*  Modification History:
  ' ''*
  ' ''*  Date          Description
  ' ''*  ========      ============================================================================
  ' ''*  20/05/2007    Changed to use datatype conversions rather than SQL wildcards.
  ' ''*                Updated error handling to new standard.
  ' ''*  23/02/2011    Used the TraceObject to ensure that all threads and connections are 
  ' ''*                closed.
  ' ''********************************************************************************************************************
  Friend Shared Sub Update(ByVal lngfldTransactionStateID As Long, ByVal strfldTransactionStateDescription As String, ByVal blnfldTransactionStateActive As Boolean)

    ' Overwrites the description and active flag of the row with the given key, on its own
    ' connection.
    Using clsTrace = New TraceObject

      Try
        Dim strSQL As String
        ' The WHERE clause on fldTransactionStateID selects the row and the key itself is never
        ' changed; both other columns are always set, even if only one of them differs.
        strSQL = "UPDATE [TRANSACTIONSTATE] SET [fldTransactionStateDescription] = @fldTransactionStateDescription, [fldTransactionStateActive] = @fldTransactionStateActive WHERE [fldTransactionStateID] = @fldTransactionStateID"
        ' Own connection, so the update commits on its own.
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
            ' The 5-second limit applies, so a row held by another transaction's lock can make
            ' this time out.
            scCommand.CommandTimeout = 5
            ' The key parameter only feeds the WHERE clause.
            scCommand.Parameters.Add("@fldTransactionStateID", FieldTypefldTransactionStateID).Value = lngfldTransactionStateID
            scCommand.Parameters.Add("@fldTransactionStateDescription", FieldTypefldTransactionStateDescription).Value = strfldTransactionStateDescription
            scCommand.Parameters.Add("@fldTransactionStateActive", FieldTypefldTransactionStateActive).Value = blnfldTransactionStateActive
            ' The affected-row count is discarded, so an ID that matches no row completes without
            ' an error and without any change.
            scCommand.ExecuteNonQuery()
          End Using
          ' Close on success; End Using disposal covers the failure path.
          scConnection.Close()
        End Using
      Catch ex As Threading.ThreadAbortException
        ' Thread aborts are logged and rethrown unchanged.
        clsTrace.Exception(ex)
        Throw
      Catch ex As Exception
        ' Other errors are logged and wrapped with an update-specific message naming the table.
        clsTrace.Exception(ex)
        Throw New ApplicationException("clsDbTRANSACTIONSTATE.Update: Error updating record in table ""TRANSACTIONSTATE"": " & ex.Message, ex)
      End Try

    End Using

  End Sub

  ' ''********************************************************************************************************************
  ' ''*  Function:    Update
  ' ''*
  ' ''*  Parameters:  drRow As clsDrTRANSACTIONSTATE
  ' ''*
  ' ''*  Returns:     Nothing
  ' ''*
  ' ''*  Modification History:
  ' ''*
  ' ''*  Date          Description
  ' ''*  ========      ============================================================================
  ' ''*  20/05/2007    Changed to use datatype conversions rather than SQL wildcards.
  ' ''*                Updated error handling to new standard.
  ' ''*  23/02/2011    Used the TraceObject to ensure that all threads and connections are 
  ' ''*                closed.
  ' ''********************************************************************************************************************
  Friend Shared Sub Update(ByVal drRow As clsDrTRANSACTIONSTATE)
    ' Updates from a row object: the key in drRow selects the record and the row's other values
    ' overwrite it; drRow itself is not changed.
    Using clsTrace = New TraceObject
      Try
        Dim strCommandText As String
        ' Same statement as the argument-based Update, so both methods write the same columns.
        strCommandText = _
                 "UPDATE [TRANSACTIONSTATE] SET [fldTransactionStateDescription] = @fldTransactionStateDescription, [fldTransactionStateActive] = @fldTransactionStateActive WHERE [fldTransactionStateID] = @fldTransactionStateID"
        ' Own connection for this single update.
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As New SqlClient.SqlCommand(strCommandText, scConnection)
            scCommand.CommandTimeout = 5
            ' The key is read from drRow, so it must hold the ID of an existing record for
            ' anything to change.
            scCommand.Parameters.Add("@fldTransactionStateID", FieldTypefldTransactionStateID).Value = drRow(FieldNamefldTransactionStateID)
            scCommand.Parameters.Add("@fldTransactionStateDescription", FieldTypefldTransactionStateDescription).Value = drRow(FieldNamefldTransactionStateDescription)
            scCommand.Parameters.Add("@fldTransactionStateActive", FieldTypefldTransactionStateActive).Value = drRow(FieldNamefldTransactionStateActive)
            ' No check of the affected-row count; a key with no match leaves the table unchanged
            ' without an error.
            scCommand.ExecuteNonQuery()
          End Using
          ' Explicit close on success; disposal handles the failure path.
          scConnection.Close()
        End Using
      Catch ex As Threading.ThreadAbortException
        ' Thread aborts are logged and rethrown.
        clsTrace.Exception(ex)
        Throw
      Catch ex As Exception
        ' Other errors are logged and wrapped, keeping the original as the inner exception.
        clsTrace.Exception(ex)
        Throw New ApplicationException("clsDbTRANSACTIONSTATE.Update: Error updating record in table ""TRANSACTIONSTATE"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

End Class
