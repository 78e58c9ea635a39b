' Writes rows of the TransactionState table through parameterized SqlClient commands. The inserts
' either let the server assign the key or take it from the caller, and the updates match rows by
' fldTransactionStateID. Each insert comes in three forms: one that opens and disposes its own
' connection from g_strConnectionString, one that uses a connection the caller has already opened,
' and one that also enlists in the caller's SqlTransaction. Values come either from separate
' arguments or from a clsDrTransactionState row indexed by the field-name constants. Server-keyed
' inserts read the new key with SELECT @@Identity on the same connection, and every database
' method runs inside a TraceObject.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbTransactionState

#Region "Fields"
  ' Database Field Names and Types
  Public Const FieldNamefldTransactionStateID As String = "fldTransactionStateID"
  ''' <summary>
  ''' Each column has a name constant and a type constant. The name constant is the key used to read
  ''' or write a clsDrTransactionState row, and the type constant records the SqlDbType the column
  ''' is bound as. The commands below pass the same SqlDbType values literally, so a change of
  ''' column type must be made in both places.
  ''' </summary>
  Public Const FieldTypefldTransactionStateID As SqlDbType = SqlDbType.BigInt
  Public Const FieldNamefldTransactionStateDescription As String = "fldTransactionStateDescription"
  Public Const FieldTypefldTransactionStateDescription As SqlDbType = SqlDbType.VarChar
  Public Const FieldNamefldTransactionStateActive As String = "fldTransactionStateActive"
  Public Const FieldTypefldTransactionStateActive As SqlDbType = SqlDbType.Bit
#End Region ' Fields

#Region "Constructors"
  ''' <summary>
  ''' The class holds no instance fields, and every operation below is Shared, so no instance is
  ''' needed to call them.
  ''' </summary>
  Public Sub New()
  End Sub
#End Region ' Constructors

#Region "Insert Command"
  Friend Overloads Shared Function Insert(ByVal strfldTransactionStateDescription As String, ByVal blnfldTransactionStateActive As Boolean) As Long
    ' The TraceObject is disposed when the method leaves, whether it returns or throws, and only
    ' after the Catch blocks below have run.
    Using pmTracer As New TraceObject
      Try
        ' Define the INSERT SQL Statement.
        Dim strSQL As String = "INSERT INTO [TransactionState] ([fldTransactionStateDescription], [fldTransactionStateActive]) VALUES (@fldTransactionStateDescription, @fldTransactionStateActive)"

        ' A fresh connection is opened for each call. The Using disposes it even when a command
        ' throws, so the explicit Close is reached only on success.
        Using pmConnection = New SqlConnection(g_strConnectionString)
          pmConnection.Open()

          Using pmCommand = New SqlCommand(strSQL, pmConnection)
            ' Each command waits at most 60 seconds before SqlClient raises a timeout, which the
            ' generic Catch wraps.
            pmCommand.CommandTimeout = 60
            ' No size is given, so SqlClient sizes the VarChar parameter from the value. The
            ' description must not be Nothing: a parameter whose Value is Nothing counts as not
            ' supplied and the server rejects the INSERT, while only DBNull.Value is sent as NULL.
            pmCommand.Parameters.Add("@fldTransactionStateDescription", SqlDbType.VarChar).Value = strfldTransactionStateDescription
            pmCommand.Parameters.Add("@fldTransactionStateActive", SqlDbType.Bit).Value = blnfldTransactionStateActive
            pmCommand.ExecuteNonQuery()
          End Using

          Using pmCommand = New SqlCommand("SELECT @@Identity", pmConnection)
            pmCommand.CommandTimeout = 60
            ' @@Identity arrives as a Decimal, and CLng turns it into the Long result, for example
            ' 42D becomes 42. If the session produced no identity value, ExecuteScalar returns
            ' DBNull and CLng throws, which the generic Catch wraps.
            Insert = CLng(pmCommand.ExecuteScalar)
          End Using

          pmConnection.Close()
        End Using

      Catch ex1 As Threading.ThreadAbortException
        ' A thread abort is logged and rethrown unchanged with its original stack, so callers
        ' still see a ThreadAbortException rather than a wrapped one.
        pmTracer.Exception(ex1)
        Throw

      Catch ex As Exception
        ' Any other failure, including SqlException, timeouts and the cast above, is logged and
        ' rethrown as an ApplicationException. Its message names the method and table, and its
        ' InnerException keeps the original.
        pmTracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.Insert: Error inserting record to table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Inserts a row whose ID the caller supplies, bound as BigInt to match the Long argument.
  ''' Nothing is read back because the caller already has the key, and any server rejection of the
  ''' value surfaces as the wrapped ApplicationException.
  ''' </summary>
  Friend Overloads Shared Sub Insert(ByVal lngfldTransactionStateID As Long, ByVal strfldTransactionStateDescription As String, ByVal blnfldTransactionStateActive As Boolean)
    Using pmTracer As New TraceObject
      Try
        ' Define the INSERT SQL Statement.
        Dim strSQL As String = "INSERT INTO [TransactionState] ([fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]) VALUES (@fldTransactionStateID, @fldTransactionStateDescription, @fldTransactionStateActive)"

        Using pmConnection = New SqlConnection(g_strConnectionString)
          pmConnection.Open()

          Using pmCommand = New SqlCommand(strSQL, pmConnection)
            pmCommand.CommandTimeout = 60
            pmCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
            pmCommand.Parameters.Add("@fldTransactionStateDescription", SqlDbType.VarChar).Value = strfldTransactionStateDescription
            pmCommand.Parameters.Add("@fldTransactionStateActive", SqlDbType.Bit).Value = blnfldTransactionStateActive
            pmCommand.ExecuteNonQuery()
          End Using

          pmConnection.Close()
        End Using

      Catch ex1 As Threading.ThreadAbortException
        pmTracer.Exception(ex1)
        Throw

      Catch ex As Exception
        pmTracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.Insert: Error inserting record to table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

#End Region ' Insert Command

#Region "InsertAutoKeys Command"
  ''' <summary>
  ''' Performs the same server-keyed insert as the first Insert, but reads its values from drRow.
  ''' Instead of returning the generated key, it writes the key into drRow's ID field.
  ''' </summary>
  Friend Overloads Shared Sub InsertAutoKeys(ByVal drRow As clsDrTransactionState)
    Using pmTracer As New TraceObject
      Try
        ' Define the INSERT SQL Statement.
        Dim strSQL As String = "INSERT INTO [TransactionState] ([fldTransactionStateDescription], [fldTransactionStateActive]) VALUES (@fldTransactionStateDescription, @fldTransactionStateActive)"

        Using pmConnection = New SqlConnection(g_strConnectionString)
          pmConnection.Open()

          Using pmCommand = New SqlCommand(strSQL, pmConnection)
            pmCommand.CommandTimeout = 60
            ' The field-name constants act as the row's keys here. Renaming a column therefore
            ' means changing the constant, the SQL text and the parameter name together.
            pmCommand.Parameters.Add("@fldTransactionStateDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionStateDescription)
            pmCommand.Parameters.Add("@fldTransactionStateActive", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionStateActive)
            pmCommand.ExecuteNonQuery()
          End Using

          Using pmCommand = New SqlCommand("SELECT @@Identity", pmConnection)
            pmCommand.CommandTimeout = 60
            ' The scalar is stored as ExecuteScalar returns it, without the CLng conversion that
            ' Insert applies.
            drRow(FieldNamefldTransactionStateID) = pmCommand.ExecuteScalar
          End Using

          pmConnection.Close()
        End Using

      Catch ex1 As Threading.ThreadAbortException
        pmTracer.Exception(ex1)
        Throw

      Catch ex As Exception
        pmTracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.InsertAutoKeys: Error inserting record to table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Inserts drRow with the ID it already holds, mirroring the explicit-key Insert overload. The
  ''' row is only read, and nothing is written back to it.
  ''' </summary>
  Friend Overloads Shared Sub InsertManualKeys(ByVal drRow As clsDrTransactionState)
    Using pmTracer As New TraceObject
      Try
        ' Define the INSERT SQL Statement.
        Dim strSQL As String = "INSERT INTO [TransactionState] ([fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]) VALUES (@fldTransactionStateID, @fldTransactionStateDescription, @fldTransactionStateActive)"

        Using pmConnection = New SqlConnection(g_strConnectionString)
          pmConnection.Open()

          Using pmCommand = New SqlCommand(strSQL, pmConnection)
            pmCommand.CommandTimeout = 60
            pmCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = drRow(FieldNamefldTransactionStateID)
            pmCommand.Parameters.Add("@fldTransactionStateDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionStateDescription)
            pmCommand.Parameters.Add("@fldTransactionStateActive", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionStateActive)
            pmCommand.ExecuteNonQuery()
          End Using

          pmConnection.Close()
        End Using

      Catch ex1 As Threading.ThreadAbortException
        pmTracer.Exception(ex1)
        Throw

      Catch ex As Exception
        pmTracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.Insert: Error inserting record to table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

#End Region ' InsertAutoKeys Command

#Region "Insert TransactionCommand"
  ''' <summary>
  ''' This form requires an already open SqlConnection, which the caller must also close, because
  ''' only the commands are disposed here. The commands carry no transaction, so this form cannot
  ''' run while the connection has a pending local transaction: SqlClient then refuses to execute,
  ''' and the error is wrapped below.
  ''' </summary>
  Friend Overloads Shared Function Insert(ByVal scConnection As SqlConnection,
                                          ByVal strfldTransactionStateDescription As String, ByVal blnfldTransactionStateActive As Boolean) As Long
    Using pmTracer As New TraceObject
      Try
        ' Define the INSERT SQL Statement.
        Dim strSQL As String = "INSERT INTO [TransactionState] ([fldTransactionStateDescription], [fldTransactionStateActive]) VALUES (@fldTransactionStateDescription, @fldTransactionStateActive)"

        Using pmCommand = New SqlCommand(strSQL, scConnection)
          pmCommand.CommandTimeout = 60
          pmCommand.Parameters.Add("@fldTransactionStateDescription", SqlDbType.VarChar).Value = strfldTransactionStateDescription
          pmCommand.Parameters.Add("@fldTransactionStateActive", SqlDbType.Bit).Value = blnfldTransactionStateActive
          pmCommand.ExecuteNonQuery()
        End Using

        ' This runs on the same caller-owned connection directly after the INSERT, with nothing in
        ' between, so @@Identity reports the value just generated.
        Using pmCommand = New SqlCommand("SELECT @@Identity", scConnection)
          pmCommand.CommandTimeout = 60
          Insert = CLng(pmCommand.ExecuteScalar)
        End Using

      Catch ex1 As Threading.ThreadAbortException
        pmTracer.Exception(ex1)
        Throw

      Catch ex As Exception
        pmTracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.Insert: Error inserting record to table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Explicit-key insert on the caller's open connection, with the same ownership and
  ''' no-transaction rules as the connection-based Insert function above.
  ''' </summary>
  Friend Overloads Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal lngfldTransactionStateID As Long,
                                     ByVal strfldTransactionStateDescription As String, ByVal blnfldTransactionStateActive As Boolean)
    Using pmTracer As New TraceObject
      Try
        ' Define the INSERT SQL Statement.
        Dim strSQL As String = "INSERT INTO [TransactionState] ([fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]) VALUES (@fldTransactionStateID, @fldTransactionStateDescription, @fldTransactionStateActive)"

        Using pmCommand = New SqlCommand(strSQL, scConnection)
          pmCommand.CommandTimeout = 60
          pmCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
          pmCommand.Parameters.Add("@fldTransactionStateDescription", SqlDbType.VarChar).Value = strfldTransactionStateDescription
          pmCommand.Parameters.Add("@fldTransactionStateActive", SqlDbType.Bit).Value = blnfldTransactionStateActive
          pmCommand.ExecuteNonQuery()
        End Using

      Catch ex1 As Threading.ThreadAbortException
        pmTracer.Exception(ex1)
        Throw

      Catch ex As Exception
        pmTracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.Insert: Error inserting record to table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

#End Region ' Insert TransactionCommand

#Region "InsertAutoKeys TransactionCommand"
  ''' <summary>
  ''' Row-based server-keyed insert on the caller's connection. It writes the generated key into
  ''' drRow and leaves opening, closing and committing to the caller.
  ''' </summary>
  Friend Overloads Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrTransactionState)
    Using pmTracer As New TraceObject
      Try
        ' Define the INSERT SQL Statement.
        Dim strSQL As String = "INSERT INTO [TransactionState] ([fldTransactionStateDescription], [fldTransactionStateActive]) VALUES (@fldTransactionStateDescription, @fldTransactionStateActive)"

        Using pmCommand = New SqlCommand(strSQL, scConnection)
          pmCommand.CommandTimeout = 60
          pmCommand.Parameters.Add("@fldTransactionStateDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionStateDescription)
          pmCommand.Parameters.Add("@fldTransactionStateActive", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionStateActive)
          pmCommand.ExecuteNonQuery()
        End Using

        Using pmCommand = New SqlCommand("SELECT @@Identity", scConnection)
          pmCommand.CommandTimeout = 60
          drRow(FieldNamefldTransactionStateID) = pmCommand.ExecuteScalar
        End Using

      Catch ex1 As Threading.ThreadAbortException
        pmTracer.Exception(ex1)
        Throw

      Catch ex As Exception
        pmTracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.InsertAutoKeys: Error inserting record to table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Explicit-key row insert on the caller's connection. It reads all three fields from drRow and
  ''' writes nothing back.
  ''' </summary>
  Friend Overloads Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrTransactionState)
    Using pmTracer As New TraceObject
      Try
        ' Define the INSERT SQL Statement.
        Dim strSQL As String = "INSERT INTO [TransactionState] ([fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]) VALUES (@fldTransactionStateID, @fldTransactionStateDescription, @fldTransactionStateActive)"

        Using pmCommand = New SqlCommand(strSQL, scConnection)
          pmCommand.CommandTimeout = 60
          pmCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = drRow(FieldNamefldTransactionStateID)
          pmCommand.Parameters.Add("@fldTransactionStateDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionStateDescription)
          pmCommand.Parameters.Add("@fldTransactionStateActive", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionStateActive)
          pmCommand.ExecuteNonQuery()
        End Using

      Catch ex1 As Threading.ThreadAbortException
        pmTracer.Exception(ex1)
        Throw

      Catch ex As Exception
        pmTracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.Insert: Error inserting record to table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

#End Region ' InsertAutoKeys TransactionCommand

#Region "Insert Transaction"
  ''' <summary>
  ''' Both commands are bound to stTransaction, which must belong to scConnection, or SqlClient
  ''' refuses to run them. The row is kept only if the caller commits; after a rollback, the
  ''' returned key names a row that does not exist.
  ''' </summary>
  Friend Overloads Shared Function Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction,
                                          ByVal strfldTransactionStateDescription As String, ByVal blnfldTransactionStateActive As Boolean) As Long
    Using pmTracer As New TraceObject
      Try
        ' Define the INSERT SQL Statement.
        Dim strSQL As String = "INSERT INTO [TransactionState] ([fldTransactionStateDescription], [fldTransactionStateActive]) VALUES (@fldTransactionStateDescription, @fldTransactionStateActive)"

        Using pmCommand = New SqlCommand(strSQL, scConnection, stTransaction)
          pmCommand.CommandTimeout = 60
          pmCommand.Parameters.Add("@fldTransactionStateDescription", SqlDbType.VarChar).Value = strfldTransactionStateDescription
          pmCommand.Parameters.Add("@fldTransactionStateActive", SqlDbType.Bit).Value = blnfldTransactionStateActive
          pmCommand.ExecuteNonQuery()
        End Using

        ' The identity query must carry the transaction too, because SqlClient rejects a command
        ' without one on a connection that has a pending transaction.
        Using pmCommand = New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
          pmCommand.CommandTimeout = 60
          Insert = CLng(pmCommand.ExecuteScalar)
        End Using

      Catch ex1 As Threading.ThreadAbortException
        pmTracer.Exception(ex1)
        Throw

      Catch ex As Exception
        pmTracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.Insert: Error inserting record to table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Explicit-key insert enlisted in stTransaction. On failure the error is wrapped and rethrown,
  ''' but the transaction is neither rolled back nor committed here; that remains the caller's job.
  ''' </summary>
  Friend Overloads Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldTransactionStateID As Long,
                                     ByVal strfldTransactionStateDescription As String, ByVal blnfldTransactionStateActive As Boolean)
    Using pmTracer As New TraceObject
      Try
        ' Define the INSERT SQL Statement.
        Dim strSQL As String = "INSERT INTO [TransactionState] ([fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]) VALUES (@fldTransactionStateID, @fldTransactionStateDescription, @fldTransactionStateActive)"

        Using pmCommand = New SqlCommand(strSQL, scConnection, stTransaction)
          pmCommand.CommandTimeout = 60
          pmCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
          pmCommand.Parameters.Add("@fldTransactionStateDescription", SqlDbType.VarChar).Value = strfldTransactionStateDescription
          pmCommand.Parameters.Add("@fldTransactionStateActive", SqlDbType.Bit).Value = blnfldTransactionStateActive
          pmCommand.ExecuteNonQuery()
        End Using

      Catch ex1 As Threading.ThreadAbortException
        pmTracer.Exception(ex1)
        Throw

      Catch ex As Exception
        pmTracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.Insert: Error inserting record to table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

#End Region ' Insert Transaction

#Region "InsertAutoKeys Transaction"
  ''' <summary>
  ''' drRow receives the new key as soon as the INSERT runs, before the caller commits. A later
  ''' rollback therefore leaves the row object holding a key that was never kept.
  ''' </summary>
  Friend Overloads Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrTransactionState)
    Using pmTracer As New TraceObject
      Try
        ' Define the INSERT SQL Statement.
        Dim strSQL As String = "INSERT INTO [TransactionState] ([fldTransactionStateDescription], [fldTransactionStateActive]) VALUES (@fldTransactionStateDescription, @fldTransactionStateActive)"

        Using pmCommand = New SqlCommand(strSQL, scConnection, stTransaction)
          pmCommand.CommandTimeout = 60
          pmCommand.Parameters.Add("@fldTransactionStateDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionStateDescription)
          pmCommand.Parameters.Add("@fldTransactionStateActive", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionStateActive)
          pmCommand.ExecuteNonQuery()
        End Using

        Using pmCommand = New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
          pmCommand.CommandTimeout = 60
          drRow(FieldNamefldTransactionStateID) = pmCommand.ExecuteScalar
        End Using

      Catch ex1 As Threading.ThreadAbortException
        pmTracer.Exception(ex1)
        Throw

      Catch ex As Exception
        pmTracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.InsertAutoKeys: Error inserting record to table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Explicit-key row insert inside stTransaction, under the same transaction rules as the other
  ''' transaction overloads.
  ''' </summary>
  Friend Overloads Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrTransactionState)
    Using pmTracer As New TraceObject
      Try
        ' Define the INSERT SQL Statement.
        Dim strSQL As String = "INSERT INTO [TransactionState] ([fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]) VALUES (@fldTransactionStateID, @fldTransactionStateDescription, @fldTransactionStateActive)"

        Using pmCommand = New SqlCommand(strSQL, scConnection, stTransaction)
          pmCommand.CommandTimeout = 60
          pmCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = drRow(FieldNamefldTransactionStateID)
          pmCommand.Parameters.Add("@fldTransactionStateDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionStateDescription)
          pmCommand.Parameters.Add("@fldTransactionStateActive", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionStateActive)
          pmCommand.ExecuteNonQuery()
        End Using

      Catch ex1 As Threading.ThreadAbortException
        pmTracer.Exception(ex1)
        Throw

      Catch ex As Exception
        pmTracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.Insert: Error inserting record to table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

#End Region ' InsertAutoKeys Transaction

#Region "Update command"
  ''' <summary>
  ''' Overwrites the description and active flag of the row matching the ID, using a connection of
  ''' its own. The affected-row count from ExecuteNonQuery is discarded, so an ID that matches no
  ''' row completes without error.
  ''' </summary>
  Friend Shared Sub Update(ByVal lngfldTransactionStateID As Long,
                           ByVal strfldTransactionStateDescription As String, ByVal blnfldTransactionStateActive As Boolean)
    Using pmTracer As New TraceObject
      Try
        ' Define the UPDATE SQL Statement.
        Dim strSQL As String = "UPDATE [TransactionState] SET [fldTransactionStateDescription] = @fldTransactionStateDescription, [fldTransactionStateActive] = @fldTransactionStateActive WHERE [fldTransactionStateID] = @fldTransactionStateID"

        Using pmConnection = New SqlConnection(g_strConnectionString)
          pmConnection.Open()

          Using pmCommand = New SqlCommand(strSQL, pmConnection)
            pmCommand.CommandTimeout = 60
            pmCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
            pmCommand.Parameters.Add("@fldTransactionStateDescription", SqlDbType.VarChar).Value = strfldTransactionStateDescription
            pmCommand.Parameters.Add("@fldTransactionStateActive", SqlDbType.Bit).Value = blnfldTransactionStateActive
            pmCommand.ExecuteNonQuery()
          End Using

          pmConnection.Close()
        End Using

      Catch ex1 As Threading.ThreadAbortException
        pmTracer.Exception(ex1)
        Throw

      Catch ex As Exception
        pmTracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.Update: Error updating record in table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Row-based form of the update above. The row's ID picks the target row and its other two fields
  ''' supply the new values, and nothing is written back to the row.
  ''' </summary>
  Friend Shared Sub Update(ByVal drRow As clsDrTransactionState)
    Using pmTracer As New TraceObject
      Try
        ' Define the UPDATE SQL Statement.
        Dim strSQL As String = "UPDATE [TransactionState] SET [fldTransactionStateDescription] = @fldTransactionStateDescription, [fldTransactionStateActive] = @fldTransactionStateActive WHERE [fldTransactionStateID] = @fldTransactionStateID"

        Using pmConnection = New SqlConnection(g_strConnectionString)
          pmConnection.Open()

          Using pmCommand = New SqlCommand(strSQL, pmConnection)
            pmCommand.CommandTimeout = 60
            pmCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = drRow(FieldNamefldTransactionStateID)
            pmCommand.Parameters.Add("@fldTransactionStateDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionStateDescription)
            pmCommand.Parameters.Add("@fldTransactionStateActive", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionStateActive)
            pmCommand.ExecuteNonQuery()
          End Using

          pmConnection.Close()
        End Using

      Catch ex1 As Threading.ThreadAbortException
        pmTracer.Exception(ex1)
        Throw

      Catch ex As Exception
        pmTracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.Update: Error updating record in table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

#End Region ' Update command

#Region "Update TransactionCommand"
  Friend Shared Sub Update(ByVal lngfldTransactionStateID As Long, ByVal ParamArray aspParams() As SqlParameter)
    Using pmTracer As New TraceObject
      ' Holds one column assignment per parameter, in the order the parameters were given.
      Dim lstParams As New List(Of String)
      Try
        For Each spParam As SqlParameter In aspParams
          ' This exception is raised inside the Try, so the generic Catch wraps it again in a
          ' message that starts with clsDbTransactionState.Update.
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          lstParams.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
        Next
        ' Define the UPDATE SQL Statement.
        Dim strSQL As String = "UPDATE [TransactionState] SET " & String.Join(", ", lstParams.ToArray) & " WHERE [fldTransactionStateID] = @fldTransactionStateID"

        ' The statement is fully built before any connection opens, so a bad parameter name fails
        ' without contacting the server. An empty aspParams leaves the SET list empty; the server
        ' rejects that statement, and the error is wrapped like any other.
        Using pmConnection = New SqlConnection(g_strConnectionString)
          pmConnection.Open()

          Using pmCommand = New SqlCommand(strSQL, pmConnection)
            pmCommand.CommandTimeout = 60
            pmCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
            ' The caller's SqlParameter objects are bound as they are, keeping their own types and
            ' values, so nothing checks them against the FieldType constants.
            pmCommand.Parameters.AddRange(aspParams)
            pmCommand.ExecuteNonQuery()
          End Using

          pmConnection.Close()
        End Using

      Catch ex1 As Threading.ThreadAbortException
        pmTracer.Exception(ex1)
        Throw

      Catch ex As Exception
        pmTracer.Exception(ex)
        Throw New ApplicationException("clsDbTransactionState.Update: Error updating record in table ""TransactionState"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

#End Region ' Update TransactionCommand

End Class ' clsDbTransactionState
