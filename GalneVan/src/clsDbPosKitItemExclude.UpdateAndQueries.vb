' Reads and writes rows of the PosKitItemExclude table. The Update overloads write one row,
' selected by PosKitItemExcludeID, on a connection the caller supplies, and some of them also take
' the caller's SqlTransaction. GetDataRow, GetDataRowLike and GetDataTable open and close their
' own connection from modGlobals.g_strConnectionString and fill the typed clsDtPosKitItemExclude
' table, so their reads are not part of any caller transaction. The ParamArray variants build
' their SET or WHERE text from the names of caller-supplied SqlParameter objects, so a parameter
' named @X addresses column [X]. Every method runs inside a modPerformance.TraceObject and reports
' exceptions to it, rethrows thread aborts unchanged, and wraps any other error in an
' ApplicationException that names the table and keeps the original as its inner exception.
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbPosKitItemExclude

  ''' <summary>
  ''' Full-row update that overwrites every non-key column, so a caller changing one field must pass
  ''' the current values of the others. A Nothing argument writes NULL; it does not leave the column
  ''' untouched. scConnection must already be open and must have no pending transaction, because
  ''' SqlCommand will not run on a connection with an open transaction unless that transaction is
  ''' assigned to it; use the overload taking stTransaction in that case.
  ''' </summary>
  Friend Shared Sub Update(
        ByVal scConnection As SqlConnection,
        ByVal guidPosKitItemExcludeID As Guid,
        ByVal guidPosKitItemID As Guid?,
        ByVal strProductCode As String,
        ByVal blnPosKitItemExcludeIsActive As Boolean?,
        ByVal dtPosKitItemExcludeCreated As Date?,
        ByVal dtPosKitItemExcludeModified As Date?
        )

    ' The tracer spans the whole call and receives any exception before it propagates to the
    ' caller.
    Using objTracer As New modPerformance.TraceObject

      Try

        ' The key column appears only in the WHERE clause, so this statement never changes the ID
        ' itself.
        Dim strSQLCmd As String =
          "UPDATE [PosKitItemExclude] " &
          "SET " &
          "[PosKitItemID] = @PosKitItemID, " &
          "[ProductCode] = @ProductCode, " &
          "[PosKitItemExcludeIsActive] = @PosKitItemExcludeIsActive, " &
          "[PosKitItemExcludeCreated] = @PosKitItemExcludeCreated, " &
          "[PosKitItemExcludeModified] = @PosKitItemExcludeModified " &
          "WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"

        Using cmdToExecute As New SqlCommand(strSQLCmd, scConnection)
          ' Timeout is in seconds; a statement that runs longer is cancelled, raises a
          ' SqlException, and is wrapped by the catch below.
          cmdToExecute.CommandTimeout = 60
          cmdToExecute.Parameters.Add("@PosKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemExcludeID
          ' DBNull.Value is what sends SQL NULL; for example, guidPosKitItemID = Nothing stores
          ' NULL in [PosKitItemID].
          If Not guidPosKitItemID.HasValue Then
            cmdToExecute.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemID
          End If
          ' String is a reference type, so it is tested with Is Nothing instead of HasValue; the
          ' NVarChar parameter has no explicit size, so its length is taken from the value.
          If strProductCode Is Nothing Then
            cmdToExecute.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode
          End If
          If Not blnPosKitItemExcludeIsActive.HasValue Then
            cmdToExecute.Parameters.Add("@PosKitItemExcludeIsActive", SqlDbType.Bit).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@PosKitItemExcludeIsActive", SqlDbType.Bit).Value = blnPosKitItemExcludeIsActive
          End If
          If Not dtPosKitItemExcludeCreated.HasValue Then
            cmdToExecute.Parameters.Add("@PosKitItemExcludeCreated", SqlDbType.DateTime).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@PosKitItemExcludeCreated", SqlDbType.DateTime).Value = dtPosKitItemExcludeCreated
          End If
          If Not dtPosKitItemExcludeModified.HasValue Then
            cmdToExecute.Parameters.Add("@PosKitItemExcludeModified", SqlDbType.DateTime).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@PosKitItemExcludeModified", SqlDbType.DateTime).Value = dtPosKitItemExcludeModified
          End If
          ' The affected-row count is discarded, so an ID that matches no row updates nothing and
          ' raises no error.
          cmdToExecute.ExecuteNonQuery()
        End Using

      Catch exThreadAbort As System.Threading.ThreadAbortException
        ' A thread abort is rethrown as is, so callers see the abort itself and not a wrapped
        ' ApplicationException.
        objTracer.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        ' Any other failure, including SQL errors and timeouts, is recorded and then replaced by
        ' an ApplicationException carrying the table name and the original message, with the
        ' original kept as InnerException.
        objTracer.Exception(ex)
        Throw New System.ApplicationException("clsDbPosKitItemExclude.Update: Error updating record in table ""PosKitItemExclude"": " & ex.Message, ex)
      End Try

    End Using

  End Sub
  ''' <summary>
  ''' Writes the values held in a typed row. A column holding DBNull in the row reaches the database
  ''' as NULL, so this overload passes row values straight through without the per-argument null
  ''' checks of the overload above.
  ''' </summary>
  Friend Shared Sub Update(
      ByVal scConnection As SqlConnection,
      ByVal drRow As clsDrPosKitItemExclude
    )

    Using objTracer As New modPerformance.TraceObject

      Try

        Dim strSQLCmd As String =
      "UPDATE [PosKitItemExclude] " &
          "SET " &
          "[PosKitItemID] = @PosKitItemID, " &
          "[ProductCode] = @ProductCode, " &
          "[PosKitItemExcludeIsActive] = @PosKitItemExcludeIsActive, " &
          "[PosKitItemExcludeCreated] = @PosKitItemExcludeCreated, " &
          "[PosKitItemExcludeModified] = @PosKitItemExcludeModified " &
      "WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"

        Using cmdToExecute As New SqlCommand(strSQLCmd, scConnection)
          cmdToExecute.CommandTimeout = 60
          ' The key is also read from the row, so changing PosKitItemExcludeID in the row updates
          ' a different record rather than renaming this one.
          cmdToExecute.Parameters.Add("@PosKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitItemExcludeID)
          cmdToExecute.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitItemID)
          cmdToExecute.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
          cmdToExecute.Parameters.Add("@PosKitItemExcludeIsActive", SqlDbType.Bit).Value = drRow(FieldNamePosKitItemExcludeIsActive)
          cmdToExecute.Parameters.Add("@PosKitItemExcludeCreated", SqlDbType.DateTime).Value = drRow(FieldNamePosKitItemExcludeCreated)
          cmdToExecute.Parameters.Add("@PosKitItemExcludeModified", SqlDbType.DateTime).Value = drRow(FieldNamePosKitItemExcludeModified)
          cmdToExecute.ExecuteNonQuery()
        End Using

      Catch exThreadAbort As System.Threading.ThreadAbortException
        objTracer.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTracer.Exception(ex)
        Throw New System.ApplicationException("clsDbPosKitItemExclude.Update: Error updating record in table ""PosKitItemExclude"": " & ex.Message, ex)
      End Try

    End Using

  End Sub
  Friend Shared Sub Update(
      ByVal scConnection As SqlConnection,
      ByVal guidPosKitItemExcludeID As Guid,
      ParamArray aspParams() As SqlParameter
    )

    Using objTracer As New modPerformance.TraceObject

      Try

        Dim strSQLCmd As String
        Dim lstAssignments As New List(Of String)

        For Each spParam As SqlParameter In aspParams
          ' This check is inside the Try, so its ApplicationException is caught below and thrown
          ' again, wrapped with the table message prefix.
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          ' The name goes into the SQL text as a bracketed column, while the value still travels
          ' as a parameter.
          lstAssignments.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
        Next

        strSQLCmd = "UPDATE [PosKitItemExclude] SET " & String.Join(", ", lstAssignments.ToArray) & " WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"
        Using cmdToExecute As New SqlCommand(strSQLCmd, scConnection)
          cmdToExecute.CommandTimeout = 60
          ' The key comes from guidPosKitItemExcludeID here; aspParams supplies only the SET
          ' columns.
          cmdToExecute.Parameters.Add("@PosKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemExcludeID
          ' AddRange attaches the caller's own SqlParameter objects. ADO.NET lets a parameter
          ' belong to only one collection at a time, so build new parameters for each call instead
          ' of reusing ones already given to another command.
          cmdToExecute.Parameters.AddRange(aspParams)
          cmdToExecute.ExecuteNonQuery()
        End Using

      Catch exThreadAbort As System.Threading.ThreadAbortException
        objTracer.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTracer.Exception(ex)
        Throw New System.ApplicationException("clsDbPosKitItemExclude.Update: Error updating record in table ""PosKitItemExclude"": " & ex.Message, ex)
      End Try

    End Using

  End Sub
  ''' <summary>
  ''' Same full-row write as the first overload, but enlisted in stTransaction, which must belong to
  ''' scConnection. The change commits or rolls back with that transaction, so Commit and Rollback
  ''' stay with the caller.
  ''' </summary>
  Friend Shared Sub Update(
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction,
        ByVal guidPosKitItemExcludeID As Guid,
        ByVal guidPosKitItemID As Guid?,
        ByVal strProductCode As String,
        ByVal blnPosKitItemExcludeIsActive As Boolean?,
        ByVal dtPosKitItemExcludeCreated As Date?,
        ByVal dtPosKitItemExcludeModified As Date?
        )

    Using objTracer As New modPerformance.TraceObject

      Try

        Dim strSQLCmd As String =
          "UPDATE [PosKitItemExclude] " &
          "SET " &
          "[PosKitItemID] = @PosKitItemID, " &
          "[ProductCode] = @ProductCode, " &
          "[PosKitItemExcludeIsActive] = @PosKitItemExcludeIsActive, " &
          "[PosKitItemExcludeCreated] = @PosKitItemExcludeCreated, " &
          "[PosKitItemExcludeModified] = @PosKitItemExcludeModified " &
          "WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"

        ' Passing the transaction to the command is what lets SqlCommand run on a connection that
        ' has a pending transaction.
        Using cmdToExecute As New SqlCommand(strSQLCmd, scConnection, stTransaction)
          cmdToExecute.CommandTimeout = 60
          cmdToExecute.Parameters.Add("@PosKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemExcludeID
          If Not guidPosKitItemID.HasValue Then
            cmdToExecute.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemID
          End If
          If strProductCode Is Nothing Then
            cmdToExecute.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode
          End If
          If Not blnPosKitItemExcludeIsActive.HasValue Then
            cmdToExecute.Parameters.Add("@PosKitItemExcludeIsActive", SqlDbType.Bit).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@PosKitItemExcludeIsActive", SqlDbType.Bit).Value = blnPosKitItemExcludeIsActive
          End If
          If Not dtPosKitItemExcludeCreated.HasValue Then
            cmdToExecute.Parameters.Add("@PosKitItemExcludeCreated", SqlDbType.DateTime).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@PosKitItemExcludeCreated", SqlDbType.DateTime).Value = dtPosKitItemExcludeCreated
          End If
          If Not dtPosKitItemExcludeModified.HasValue Then
            cmdToExecute.Parameters.Add("@PosKitItemExcludeModified", SqlDbType.DateTime).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@PosKitItemExcludeModified", SqlDbType.DateTime).Value = dtPosKitItemExcludeModified
          End If
          ' Inside a transaction, SQL Server holds the lock on the updated row until the caller
          ' commits or rolls back.
          cmdToExecute.ExecuteNonQuery()
        End Using

      Catch exThreadAbort As System.Threading.ThreadAbortException
        objTracer.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTracer.Exception(ex)
        Throw New System.ApplicationException("clsDbPosKitItemExclude.Update: Error updating record in table ""PosKitItemExclude"": " & ex.Message, ex)
      End Try

    End Using

  End Sub
  ''' <summary>
  ''' Row-based update inside the caller's transaction; all values, including DBNull and the key,
  ''' come straight from drRow.
  ''' </summary>
  Friend Shared Sub Update(
      ByVal scConnection As SqlConnection,
      ByVal stTransaction As SqlTransaction,
      ByVal drRow As clsDrPosKitItemExclude
    )

    Using objTracer As New modPerformance.TraceObject

      Try

        Dim strSQLCmd As String =
      "UPDATE [PosKitItemExclude] " &
          "SET " &
          "[PosKitItemID] = @PosKitItemID, " &
          "[ProductCode] = @ProductCode, " &
          "[PosKitItemExcludeIsActive] = @PosKitItemExcludeIsActive, " &
          "[PosKitItemExcludeCreated] = @PosKitItemExcludeCreated, " &
          "[PosKitItemExcludeModified] = @PosKitItemExcludeModified " &
      "WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"

        Using cmdToExecute As New SqlCommand(strSQLCmd, scConnection, stTransaction)
          cmdToExecute.CommandTimeout = 60
          cmdToExecute.Parameters.Add("@PosKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitItemExcludeID)
          cmdToExecute.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitItemID)
          cmdToExecute.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
          cmdToExecute.Parameters.Add("@PosKitItemExcludeIsActive", SqlDbType.Bit).Value = drRow(FieldNamePosKitItemExcludeIsActive)
          cmdToExecute.Parameters.Add("@PosKitItemExcludeCreated", SqlDbType.DateTime).Value = drRow(FieldNamePosKitItemExcludeCreated)
          cmdToExecute.Parameters.Add("@PosKitItemExcludeModified", SqlDbType.DateTime).Value = drRow(FieldNamePosKitItemExcludeModified)
          cmdToExecute.ExecuteNonQuery()
        End Using

      Catch exThreadAbort As System.Threading.ThreadAbortException
        objTracer.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTracer.Exception(ex)
        Throw New System.ApplicationException("clsDbPosKitItemExclude.Update: Error updating record in table ""PosKitItemExclude"": " & ex.Message, ex)
      End Try

    End Using

  End Sub
  ''' <summary>
  ''' Partial update inside the caller's transaction, with the SET list built from parameter names
  ''' exactly as in the non-transaction ParamArray overload.
  ''' </summary>
  Friend Shared Sub Update(
      ByVal scConnection As SqlConnection,
      ByVal stTransaction As SqlTransaction,
      ByVal guidPosKitItemExcludeID As Guid,
      ParamArray aspParams() As SqlParameter
    )

    Using objTracer As New modPerformance.TraceObject

      Try

        Dim strSQLCmd As String
        Dim lstAssignments As New List(Of String)

        For Each spParam As SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          ' TrimStart removes only leading '@' characters, so the rest of the name is used
          ' verbatim as the column.
          lstAssignments.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
        Next

        strSQLCmd = "UPDATE [PosKitItemExclude] SET " & String.Join(", ", lstAssignments.ToArray) & " WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"
        Using cmdToExecute As New SqlCommand(strSQLCmd, scConnection, stTransaction)
          cmdToExecute.CommandTimeout = 60
          cmdToExecute.Parameters.Add("@PosKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemExcludeID
          cmdToExecute.Parameters.AddRange(aspParams)
          cmdToExecute.ExecuteNonQuery()
        End Using

      Catch exThreadAbort As System.Threading.ThreadAbortException
        objTracer.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTracer.Exception(ex)
        Throw New System.ApplicationException("clsDbPosKitItemExclude.Update: Error updating record in table ""PosKitItemExclude"": " & ex.Message, ex)
      End Try

    End Using

  End Sub
  ''' <summary>
  ''' Returns the first row of an unfiltered SELECT, or Nothing when the table is empty. With no
  ''' ORDER BY, which row comes first is up to the server.
  ''' </summary>
  Friend Shared Function GetDataRow() As clsDrPosKitItemExclude

    Using objTracer As New modPerformance.TraceObject

      Dim drRow As clsDrPosKitItemExclude = Nothing

      Try

        Dim strSQLCmd As String =
          "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] " &
          "FROM [PosKitItemExclude]"

        ' The connection is scoped to this call, and the Using block releases it even when Fill
        ' throws.
        Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
          scConnection.Open()
          Using cmdToExecute As New SqlCommand(strSQLCmd, scConnection)
            cmdToExecute.CommandTimeout = 60
            Using daAdapter As New SqlDataAdapter(cmdToExecute)
              Using dtTable As New clsDtPosKitItemExclude
                ' Fill loads every selected row into memory even though only the first is kept.
                daAdapter.Fill(dtTable)
                If dtTable.Rows.Count > 0 Then
                  ' DirectCast relies on the typed table creating its rows as
                  ' clsDrPosKitItemExclude.
                  drRow = DirectCast(dtTable.Rows(0), clsDrPosKitItemExclude)
                End If
              End Using
            End Using
          End Using
          scConnection.Close()
        End Using

      Catch exThreadAbort As System.Threading.ThreadAbortException
        objTracer.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTracer.Exception(ex)
        Throw New System.ApplicationException("clsDbPosKitItemExclude.GetDataRow: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
      End Try

      ' Stays Nothing when no row was found, so callers must test the result before reading its
      ' columns.
      Return drRow

    End Using

  End Function
  Friend Shared Function GetDataRow(
      ParamArray aspParams() As SqlParameter
    ) As clsDrPosKitItemExclude

    Using objTracer As New modPerformance.TraceObject

      Dim drRow As clsDrPosKitItemExclude = Nothing

      Try

        Dim strSQLCmd As String
        Dim spParam As SqlParameter
        Dim lstConditions As New List(Of String)

        strSQLCmd =
          "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] " &
          "FROM [PosKitItemExclude]"

        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          ' Trim strips '@' from both ends of the name, unlike the TrimStart used by the Update
          ' overloads.
          lstConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next

        ' Join here is the Visual Basic Strings.Join, which takes the array first and the
        ' separator second.
        If lstConditions.Count > 0 Then
          strSQLCmd = strSQLCmd & " WHERE " & Join(lstConditions.ToArray, " AND ")
        End If

        Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
          scConnection.Open()
          Using cmdToExecute As New SqlCommand(strSQLCmd, scConnection)
            cmdToExecute.CommandTimeout = 60
            ' The same one-collection rule for SqlParameter objects applies here, since the
            ' caller's objects are attached directly.
            cmdToExecute.Parameters.AddRange(aspParams)
            Using daAdapter As New SqlDataAdapter(cmdToExecute)
              Using dtTable As New clsDtPosKitItemExclude
                daAdapter.Fill(dtTable)
                If dtTable.Rows.Count > 0 Then
                  drRow = DirectCast(dtTable.Rows(0), clsDrPosKitItemExclude)
                End If
              End Using
            End Using
          End Using
          scConnection.Close()
        End Using

      Catch exThreadAbort As System.Threading.ThreadAbortException
        objTracer.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTracer.Exception(ex)
        Throw New System.ApplicationException("clsDbPosKitItemExclude.GetDataRow: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
      End Try

      Return drRow

    End Using

  End Function
  Friend Shared Function GetDataRowLike(
      ParamArray aspParams() As SqlParameter
    ) As clsDrPosKitItemExclude

    Using objTracer As New modPerformance.TraceObject

      Dim drRow As clsDrPosKitItemExclude = Nothing

      Try

        Dim strSQLCmd As String
        Dim spParam As SqlParameter
        Dim lstConditions As New List(Of String)

        strSQLCmd =
          "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] " &
          "FROM [PosKitItemExclude]"

        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          ' The choice depends on the runtime type of Value, not on the parameter's SqlDbType, so
          ' a parameter holding DBNull or no value takes the = form.
          If TypeOf spParam.Value Is String Then
            lstConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            lstConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next

        If lstConditions.Count > 0 Then
          strSQLCmd = strSQLCmd & " WHERE " & Join(lstConditions.ToArray, " AND ")
        End If

        Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
          scConnection.Open()
          Using cmdToExecute As New SqlCommand(strSQLCmd, scConnection)
            cmdToExecute.CommandTimeout = 60
            cmdToExecute.Parameters.AddRange(aspParams)
            Using daAdapter As New SqlDataAdapter(cmdToExecute)
              Using dtTable As New clsDtPosKitItemExclude
                daAdapter.Fill(dtTable)
                If dtTable.Rows.Count > 0 Then
                  drRow = DirectCast(dtTable.Rows(0), clsDrPosKitItemExclude)
                End If
              End Using
            End Using
          End Using
          scConnection.Close()
        End Using

      Catch exThreadAbort As System.Threading.ThreadAbortException
        objTracer.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTracer.Exception(ex)
        Throw New System.ApplicationException("clsDbPosKitItemExclude.GetDataRow: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
      End Try

      Return drRow

    End Using

  End Function
  ''' <summary>
  ''' Returns the first row whose PosKitItemExcludeID equals the argument, or Nothing when there is
  ''' none.
  ''' </summary>
  Friend Shared Function GetDataRow(
      ByVal guidPosKitItemExcludeID As Guid
    ) As clsDrPosKitItemExclude

    Using objTracer As New modPerformance.TraceObject

      Dim drRow As clsDrPosKitItemExclude = Nothing

      Try

        Dim strSQLCmd As String =
          "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] " &
          "FROM [PosKitItemExclude] " &
          "WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"

        Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
          scConnection.Open()
          Using cmdToExecute As New SqlCommand(strSQLCmd, scConnection)
            cmdToExecute.CommandTimeout = 60
            ' AddWithValue infers UniqueIdentifier from the Guid type, the same type the Update
            ' overloads set explicitly.
            cmdToExecute.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)
            Using daAdapter As New SqlDataAdapter(cmdToExecute)
              Using dtTable As New clsDtPosKitItemExclude
                daAdapter.Fill(dtTable)
                If dtTable.Rows.Count > 0 Then
                  drRow = DirectCast(dtTable.Rows(0), clsDrPosKitItemExclude)
                End If
              End Using
            End Using
          End Using
          scConnection.Close()
        End Using

      Catch exThreadAbort As System.Threading.ThreadAbortException
        objTracer.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTracer.Exception(ex)
        Throw New System.ApplicationException("clsDbPosKitItemExclude.GetDataRow: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
      End Try

      Return drRow

    End Using

  End Function
  ''' <summary>
  ''' Loads every row of the table into a new typed table that the caller then owns; when there are
  ''' no rows, an empty table comes back, not Nothing.
  ''' </summary>
  Friend Shared Function GetDataTable() As clsDtPosKitItemExclude

    Using objTracer As New modPerformance.TraceObject

      Dim dtTable As clsDtPosKitItemExclude

      Try

        Dim strSQLCmd As String =
          "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] " &
          "FROM [PosKitItemExclude]"

        Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
          scConnection.Open()
          Using cmdToExecute As New SqlCommand(strSQLCmd, scConnection)
            cmdToExecute.CommandTimeout = 60
            Using daAdapter As New SqlDataAdapter(cmdToExecute)
              ' If any step before this line throws, the method rethrows and never reaches the
              ' Return with an unassigned table.
              dtTable = New clsDtPosKitItemExclude
              daAdapter.Fill(dtTable)
            End Using
          End Using
          scConnection.Close()
        End Using

      Catch exThreadAbort As System.Threading.ThreadAbortException
        objTracer.Exception(exThreadAbort)
        Throw
      Catch ex As Exception
        objTracer.Exception(ex)
        Throw New System.ApplicationException("clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
      End Try

      Return dtTable

    End Using

  End Function

End Class
