' Writes rows of the SalesShift table through ADO.NET SqlClient commands. Inserts either let the
' database assign fldSalesShiftID and read it back with SELECT @@Identity, or supply the key
' explicitly. Updates either rewrite all six non-key columns or only the columns passed as
' SqlParameter objects. Values come either as separate typed arguments or from a clsDrSalesShift
' row, read through the FieldName constants. Inserts and the connection-taking Update overloads
' run on the caller's open connection, so the caller owns opening it and any commit or rollback;
' the other Update overloads open and close their own connection from g_strConnectionString.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSalesShift

#Region " Column Field Name Constants "

#End Region

#Region " Insert Commands "

  ''' <summary>
  ''' Inserts one shift without a key, then asks the same session for the identity value it just
  ''' generated and returns it as a Long. The caller's connection must already be open, and
  ''' stTransaction must be the transaction pending on it, if there is one.
  ''' </summary>
  Friend Shared Function Insert(ByVal scConnection As SqlConnection,
                                ByVal stTransaction As SqlTransaction,
                                ByVal dtfldSalesShiftOpenDate As Date,
                                ByVal dtfldSalesShiftCloseDate As Date,
                                ByVal blnfldSalesShiftClosed As Boolean,
                                ByVal strfldSalesShiftComputerName As String,
                                ByVal strfldSalesShiftNote As String,
                                ByVal blnfldSalesShiftExported As Boolean?) As Long

    ' The trace object is disposed at End Using on both the return path and the throw path, so it
    ' brackets the whole call even when the insert fails.
    Using Trace As New modPerformance.TraceObject

      ' Declared outside the Try so it is still in scope at the Return after End Try.
      Dim lngNewAutoKey As Long

      Try

        Dim strSQL As String =
          "INSERT INTO [SalesShift] (" &
            "[fldSalesShiftOpenDate], " &
            "[fldSalesShiftCloseDate], " &
            "[fldSalesShiftClosed], " &
            "[fldSalesShiftComputerName], " &
            "[fldSalesShiftNote], " &
            "[fldSalesShiftExported]" &
          ") VALUES (" &
            "@fldSalesShiftOpenDate, " &
            "@fldSalesShiftCloseDate, " &
            "@fldSalesShiftClosed, " &
            "@fldSalesShiftComputerName, " &
            "@fldSalesShiftNote, " &
            "@fldSalesShiftExported" &
          ")"

        ' The command is bound to stTransaction because SqlClient refuses to run a command on a
        ' connection with a pending local transaction unless the command carries that transaction.
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)

          ' Sixty seconds, replacing the SqlCommand default of thirty; the same value is used by
          ' every command in this class.
          scCommand.CommandTimeout = 60

          ' SQL datetime cannot hold dates before 1753, so an unassigned Date (Date.MinValue)
          ' passed here makes the insert fail, and the failure is reported as
          ' ApplicationException.
          scCommand.Parameters.Add("@fldSalesShiftOpenDate", SqlDbType.DateTime).Value = dtfldSalesShiftOpenDate
          scCommand.Parameters.Add("@fldSalesShiftCloseDate", SqlDbType.DateTime).Value = dtfldSalesShiftCloseDate
          scCommand.Parameters.Add("@fldSalesShiftClosed", SqlDbType.Bit).Value = blnfldSalesShiftClosed
          ' Unlike the note, the computer name is not mapped to DBNull, so callers are expected to
          ' pass an actual string here.
          scCommand.Parameters.Add("@fldSalesShiftComputerName", SqlDbType.VarChar).Value = strfldSalesShiftComputerName
          ' Nothing becomes SQL NULL through DBNull.Value, while an empty string is stored as an
          ' empty string, not as NULL.
          If strfldSalesShiftNote Is Nothing Then
            scCommand.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = strfldSalesShiftNote
          End If
          ' An empty Boolean? is stored as NULL; True and False become bit 1 and 0.
          If Not blnfldSalesShiftExported.HasValue Then
            scCommand.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = blnfldSalesShiftExported
          End If

          ' The affected-row count is not checked; a failed insert shows up only as an exception.
          scCommand.ExecuteNonQuery()

        End Using

        ' @@Identity is scoped to the session, so this must run on the same connection and
        ' transaction, and after the insert; on any other connection it would not see the value
        ' just generated.
        Using scCommand As SqlCommand = New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
          scCommand.CommandTimeout = 60
          ' SqlClient returns the identity as a Decimal, which CLng turns into the Long key. If
          ' there is no identity value, the result is DBNull, the cast fails, and the caller
          ' receives ApplicationException.
          lngNewAutoKey = CLng(scCommand.ExecuteScalar())
        End Using

      Catch ex As System.Threading.ThreadAbortException
        ' This catch comes before the general Exception catch so that a thread abort is logged and
        ' rethrown unchanged, with its stack, instead of being wrapped.
        Trace.Exception(ex)
        Throw
      Catch ex As Exception
        Trace.Exception(ex)
        ' The original exception stays available as InnerException, and its message is appended
        ' after the method and table text so that logs show both.
        Throw New ApplicationException("clsDbSalesShift.Insert: Error inserting record to table ""SalesShift"": " & ex.Message, ex)
      End Try

      Return lngNewAutoKey

    End Using

  End Function

  ''' <summary>
  ''' Inserts one shift with a caller-chosen key and returns nothing, because the caller already
  ''' knows the key. A duplicate key raises a SqlException, which is wrapped like any other failure.
  ''' Nothing here sets IDENTITY_INSERT, so if the column is an identity column, the session must
  ''' already allow explicit values.
  ''' </summary>
  Friend Shared Sub Insert(ByVal scConnection As SqlConnection,
                           ByVal stTransaction As SqlTransaction,
                           ByVal lngfldSalesShiftID As Long,
                           ByVal dtfldSalesShiftOpenDate As Date,
                           ByVal dtfldSalesShiftCloseDate As Date,
                           ByVal blnfldSalesShiftClosed As Boolean,
                           ByVal strfldSalesShiftComputerName As String,
                           ByVal strfldSalesShiftNote As String,
                           ByVal blnfldSalesShiftExported As Boolean?)

    Using Trace As New modPerformance.TraceObject

      Try

        Dim strSQL As String =
          "INSERT INTO [SalesShift] (" &
            "[fldSalesShiftID], " &
            "[fldSalesShiftOpenDate], " &
            "[fldSalesShiftCloseDate], " &
            "[fldSalesShiftClosed], " &
            "[fldSalesShiftComputerName], " &
            "[fldSalesShiftNote], " &
            "[fldSalesShiftExported]" &
          ") VALUES (" &
            "@fldSalesShiftID, " &
            "@fldSalesShiftOpenDate, " &
            "@fldSalesShiftCloseDate, " &
            "@fldSalesShiftClosed, " &
            "@fldSalesShiftComputerName, " &
            "@fldSalesShiftNote, " &
            "@fldSalesShiftExported" &
          ")"

        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)

          scCommand.CommandTimeout = 60

          ' BigInt matches the 64-bit Long used for the key everywhere in this class.
          scCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
          scCommand.Parameters.Add("@fldSalesShiftOpenDate", SqlDbType.DateTime).Value = dtfldSalesShiftOpenDate
          scCommand.Parameters.Add("@fldSalesShiftCloseDate", SqlDbType.DateTime).Value = dtfldSalesShiftCloseDate
          scCommand.Parameters.Add("@fldSalesShiftClosed", SqlDbType.Bit).Value = blnfldSalesShiftClosed
          scCommand.Parameters.Add("@fldSalesShiftComputerName", SqlDbType.VarChar).Value = strfldSalesShiftComputerName
          If strfldSalesShiftNote Is Nothing Then
            scCommand.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = strfldSalesShiftNote
          End If
          If Not blnfldSalesShiftExported.HasValue Then
            scCommand.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = blnfldSalesShiftExported
          End If

          scCommand.ExecuteNonQuery()

        End Using

        Return

      Catch ex As System.Threading.ThreadAbortException
        Trace.Exception(ex)
        Throw
      Catch ex As Exception
        Trace.Exception(ex)
        Throw New ApplicationException("clsDbSalesShift.Insert: Error inserting record to table ""SalesShift"": " & ex.Message, ex)
      End Try

    End Using

  End Sub

  ''' <summary>
  ''' Inserts the values held in drRow and writes the generated identity back into that row's key
  ''' field, so after the call the row can be used by the row-based Update overloads. It must run on
  ''' the caller's connection and transaction for the same reason as the Long-returning Insert.
  ''' </summary>
  Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection,
                                   ByVal stTransaction As SqlTransaction,
                                   ByVal drRow As clsDbSalesShift.clsDrSalesShift)

    Using Trace As New modPerformance.TraceObject

      Try

        Dim strSQL As String =
          "INSERT INTO [SalesShift] (" &
            "[fldSalesShiftOpenDate], " &
            "[fldSalesShiftCloseDate], " &
            "[fldSalesShiftClosed], " &
            "[fldSalesShiftComputerName], " &
            "[fldSalesShiftNote], " &
            "[fldSalesShiftExported]" &
          ") VALUES (" &
            "@fldSalesShiftOpenDate, " &
            "@fldSalesShiftCloseDate, " &
            "@fldSalesShiftClosed, " &
            "@fldSalesShiftComputerName, " &
            "@fldSalesShiftNote, " &
            "@fldSalesShiftExported" &
          ")"

        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)

          scCommand.CommandTimeout = 60

          ' Row values are passed as they are, with no Nothing check: a DBNull in the row goes to
          ' the server as NULL, and the SqlDbType set on each parameter decides how the stored
          ' value is converted.
          scCommand.Parameters.Add("@fldSalesShiftOpenDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSalesShiftOpenDate)
          scCommand.Parameters.Add("@fldSalesShiftCloseDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSalesShiftCloseDate)
          scCommand.Parameters.Add("@fldSalesShiftClosed", SqlDbType.Bit).Value = drRow(FieldNamefldSalesShiftClosed)
          scCommand.Parameters.Add("@fldSalesShiftComputerName", SqlDbType.VarChar).Value = drRow(FieldNamefldSalesShiftComputerName)
          scCommand.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = drRow(FieldNamefldSalesShiftNote)
          scCommand.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = drRow(FieldNamefldSalesShiftExported)

          scCommand.ExecuteNonQuery()

        End Using

        Using scCommand As SqlCommand = New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
          scCommand.CommandTimeout = 60
          ' The scalar is stored in the row unconverted, as the Decimal that SqlClient returns,
          ' unlike the Long-returning Insert, which casts it with CLng.
          drRow(FieldNamefldSalesShiftID) = scCommand.ExecuteScalar()
        End Using

        Return

      Catch ex As System.Threading.ThreadAbortException
        Trace.Exception(ex)
        Throw
      Catch ex As Exception
        Trace.Exception(ex)
        Throw New ApplicationException("clsDbSalesShift.InsertAutoKeys: Error inserting record to table ""SalesShift"": " & ex.Message, ex)
      End Try

    End Using

  End Sub

  ''' <summary>
  ''' Inserts drRow including its key field, so the row's fldSalesShiftID must be filled before the
  ''' call. The same explicit-key rules apply as for the key-taking Insert.
  ''' </summary>
  Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection,
                                     ByVal stTransaction As SqlTransaction,
                                     ByVal drRow As clsDbSalesShift.clsDrSalesShift)

    Using Trace As New modPerformance.TraceObject

      Try

        Dim strSQL As String =
          "INSERT INTO [SalesShift] (" &
            "[fldSalesShiftID], " &
            "[fldSalesShiftOpenDate], " &
            "[fldSalesShiftCloseDate], " &
            "[fldSalesShiftClosed], " &
            "[fldSalesShiftComputerName], " &
            "[fldSalesShiftNote], " &
            "[fldSalesShiftExported]" &
          ") VALUES (" &
            "@fldSalesShiftID, " &
            "@fldSalesShiftOpenDate, " &
            "@fldSalesShiftCloseDate, " &
            "@fldSalesShiftClosed, " &
            "@fldSalesShiftComputerName, " &
            "@fldSalesShiftNote, " &
            "@fldSalesShiftExported" &
          ")"

        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)

          scCommand.CommandTimeout = 60

          ' The key is read from the row exactly as stored; a row whose key field holds DBNull
          ' sends NULL for the key column.
          scCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
          scCommand.Parameters.Add("@fldSalesShiftOpenDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSalesShiftOpenDate)
          scCommand.Parameters.Add("@fldSalesShiftCloseDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSalesShiftCloseDate)
          scCommand.Parameters.Add("@fldSalesShiftClosed", SqlDbType.Bit).Value = drRow(FieldNamefldSalesShiftClosed)
          scCommand.Parameters.Add("@fldSalesShiftComputerName", SqlDbType.VarChar).Value = drRow(FieldNamefldSalesShiftComputerName)
          scCommand.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = drRow(FieldNamefldSalesShiftNote)
          scCommand.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = drRow(FieldNamefldSalesShiftExported)

          scCommand.ExecuteNonQuery()

        End Using

        Return

      Catch ex As System.Threading.ThreadAbortException
        Trace.Exception(ex)
        Throw
      Catch ex As Exception
        Trace.Exception(ex)
        Throw New ApplicationException("clsDbSalesShift.Insert: Error inserting record to table ""SalesShift"": " & ex.Message, ex)
      End Try

    End Using

  End Sub

#End Region

#Region " Update Commands "

  ''' <summary>
  ''' Rewrites all six non-key columns of the shift whose key is lngfldSalesShiftID, on a connection
  ''' of its own. The change is committed on its own, outside any transaction the caller holds
  ''' elsewhere, so rolling back that transaction does not undo it.
  ''' </summary>
  Friend Shared Sub Update(ByVal lngfldSalesShiftID As Long,
                           ByVal dtfldSalesShiftOpenDate As Date,
                           ByVal dtfldSalesShiftCloseDate As Date,
                           ByVal blnfldSalesShiftClosed As Boolean,
                           ByVal strfldSalesShiftComputerName As String,
                           ByVal strfldSalesShiftNote As String,
                           ByVal blnfldSalesShiftExported As Boolean?)

    Using Trace As New modPerformance.TraceObject

      Try

        ' A key that matches no row updates nothing and raises no error, because the row count
        ' from ExecuteNonQuery is ignored.
        Dim strSQL As String =
          "UPDATE [SalesShift] SET " &
            "[fldSalesShiftOpenDate] = @fldSalesShiftOpenDate, " &
            "[fldSalesShiftCloseDate] = @fldSalesShiftCloseDate, " &
            "[fldSalesShiftClosed] = @fldSalesShiftClosed, " &
            "[fldSalesShiftComputerName] = @fldSalesShiftComputerName, " &
            "[fldSalesShiftNote] = @fldSalesShiftNote, " &
            "[fldSalesShiftExported] = @fldSalesShiftExported" &
          " WHERE " &
            "[fldSalesShiftID] = @fldSalesShiftID"

        ' A new connection is built for each call; the Using block disposes it even when the
        ' command throws, and disposing a SqlConnection also closes it.
        Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)

            scCommand.CommandTimeout = 60

            scCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
            scCommand.Parameters.Add("@fldSalesShiftOpenDate", SqlDbType.DateTime).Value = dtfldSalesShiftOpenDate
            scCommand.Parameters.Add("@fldSalesShiftCloseDate", SqlDbType.DateTime).Value = dtfldSalesShiftCloseDate
            scCommand.Parameters.Add("@fldSalesShiftClosed", SqlDbType.Bit).Value = blnfldSalesShiftClosed
            scCommand.Parameters.Add("@fldSalesShiftComputerName", SqlDbType.VarChar).Value = strfldSalesShiftComputerName
            If strfldSalesShiftNote Is Nothing Then
              scCommand.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = DBNull.Value
            Else
              scCommand.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = strfldSalesShiftNote
            End If
            If Not blnfldSalesShiftExported.HasValue Then
              scCommand.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = DBNull.Value
            Else
              scCommand.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = blnfldSalesShiftExported
            End If

            scCommand.ExecuteNonQuery()

          End Using
          ' The explicit close runs only on success; on an exception, End Using still closes the
          ' connection through Dispose.
          scConnection.Close()
        End Using

        Return

      Catch ex As System.Threading.ThreadAbortException
        Trace.Exception(ex)
        Throw
      Catch ex As Exception
        Trace.Exception(ex)
        Throw New ApplicationException("clsDbSalesShift.Update: Error updating record in table ""SalesShift"": " & ex.Message, ex)
      End Try

    End Using

  End Sub

  ''' <summary>
  ''' Row-based form of the full update on its own connection: the key and all six column values
  ''' come from drRow, and whatever the row holds, including DBNull, overwrites the stored values.
  ''' </summary>
  Friend Shared Sub Update(ByVal drRow As clsDbSalesShift.clsDrSalesShift)

    Using Trace As New modPerformance.TraceObject

      Try

        Dim strSQL As String =
          "UPDATE [SalesShift] SET " &
            "[fldSalesShiftOpenDate] = @fldSalesShiftOpenDate, " &
            "[fldSalesShiftCloseDate] = @fldSalesShiftCloseDate, " &
            "[fldSalesShiftClosed] = @fldSalesShiftClosed, " &
            "[fldSalesShiftComputerName] = @fldSalesShiftComputerName, " &
            "[fldSalesShiftNote] = @fldSalesShiftNote, " &
            "[fldSalesShiftExported] = @fldSalesShiftExported" &
          " WHERE " &
            "[fldSalesShiftID] = @fldSalesShiftID"

        Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)

            scCommand.CommandTimeout = 60

            ' The row's key field chooses which record is changed, so it must hold the key of an
            ' existing record, for example one filled in by InsertAutoKeys.
            scCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
            scCommand.Parameters.Add("@fldSalesShiftOpenDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSalesShiftOpenDate)
            scCommand.Parameters.Add("@fldSalesShiftCloseDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSalesShiftCloseDate)
            scCommand.Parameters.Add("@fldSalesShiftClosed", SqlDbType.Bit).Value = drRow(FieldNamefldSalesShiftClosed)
            scCommand.Parameters.Add("@fldSalesShiftComputerName", SqlDbType.VarChar).Value = drRow(FieldNamefldSalesShiftComputerName)
            scCommand.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = drRow(FieldNamefldSalesShiftNote)
            scCommand.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = drRow(FieldNamefldSalesShiftExported)

            scCommand.ExecuteNonQuery()

          End Using
          scConnection.Close()
        End Using

        Return

      Catch ex As System.Threading.ThreadAbortException
        Trace.Exception(ex)
        Throw
      Catch ex As Exception
        Trace.Exception(ex)
        Throw New ApplicationException("clsDbSalesShift.Update: Error updating record in table ""SalesShift"": " & ex.Message, ex)
      End Try

    End Using

  End Sub

  Friend Shared Sub Update(ByVal lngfldSalesShiftID As Long,
                           ByVal ParamArray aspParams() As SqlParameter)

    Using Trace As New modPerformance.TraceObject

      Dim strSQL As String
      ' Collects one "[column] = @name" fragment per passed parameter, in the order given.
      Dim astrParamDefinitions As New List(Of String)()

      Try

        'Add all passed parameters to strSQL
        For Each spParam As SqlParameter In aspParams
          ' This check throws inside the Try, so the general Catch below wraps its exception
          ' again; the caller sees it as the InnerException of the Update error.
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          ' TrimStart drops the leading '@' characters, so the parameter name @fldSalesShiftNote
          ' becomes the column [fldSalesShiftNote].
          astrParamDefinitions.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
        Next
        ' With no parameters passed, the SET list is empty, the server rejects the statement, and
        ' the caller receives ApplicationException, so at least one parameter is needed.
        strSQL = "UPDATE [SalesShift] SET " & String.Join(", ", astrParamDefinitions.ToArray()) &
                 " WHERE " & "[fldSalesShiftID] = @fldSalesShiftID"

        Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)

            scCommand.CommandTimeout = 60

            ' The key gets its own parameter, so aspParams needs to carry only the columns to set.
            scCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
            ' The caller's SqlParameter objects themselves are attached to this command's
            ' collection. SqlClient rejects a parameter that already belongs to another
            ' collection, so new instances are needed for each call.
            scCommand.Parameters.AddRange(aspParams)

            scCommand.ExecuteNonQuery()

          End Using
          scConnection.Close()
        End Using

        Return

      Catch ex As System.Threading.ThreadAbortException
        Trace.Exception(ex)
        Throw
      Catch ex As Exception
        Trace.Exception(ex)
        Throw New ApplicationException("clsDbSalesShift.Update: Error updating record in table ""SalesShift"": " & ex.Message, ex)
      End Try

    End Using

  End Sub

  ''' <summary>
  ''' Full update on a connection the caller has already opened and keeps open, with no transaction
  ''' argument. SqlClient refuses to run a command without a transaction on a connection with a
  ''' pending local transaction, so this overload suits only connections with no transaction in
  ''' progress.
  ''' </summary>
  Friend Shared Sub Update(ByVal scConnection As SqlConnection,
                           ByVal lngfldSalesShiftID As Long,
                           ByVal dtfldSalesShiftOpenDate As Date,
                           ByVal dtfldSalesShiftCloseDate As Date,
                           ByVal blnfldSalesShiftClosed As Boolean,
                           ByVal strfldSalesShiftComputerName As String,
                           ByVal strfldSalesShiftNote As String,
                           ByVal blnfldSalesShiftExported As Boolean?)

    Using Trace As New modPerformance.TraceObject

      Try

        Dim strSQL As String =
          "UPDATE [SalesShift] SET " &
            "[fldSalesShiftOpenDate] = @fldSalesShiftOpenDate, " &
            "[fldSalesShiftCloseDate] = @fldSalesShiftCloseDate, " &
            "[fldSalesShiftClosed] = @fldSalesShiftClosed, " &
            "[fldSalesShiftComputerName] = @fldSalesShiftComputerName, " &
            "[fldSalesShiftNote] = @fldSalesShiftNote, " &
            "[fldSalesShiftExported] = @fldSalesShiftExported" &
          " WHERE " &
            "[fldSalesShiftID] = @fldSalesShiftID"

        ' The connection is neither opened nor closed here; its state before and after the call is
        ' the caller's concern.
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)

          scCommand.CommandTimeout = 60

          scCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
          scCommand.Parameters.Add("@fldSalesShiftOpenDate", SqlDbType.DateTime).Value = dtfldSalesShiftOpenDate
          scCommand.Parameters.Add("@fldSalesShiftCloseDate", SqlDbType.DateTime).Value = dtfldSalesShiftCloseDate
          scCommand.Parameters.Add("@fldSalesShiftClosed", SqlDbType.Bit).Value = blnfldSalesShiftClosed
          scCommand.Parameters.Add("@fldSalesShiftComputerName", SqlDbType.VarChar).Value = strfldSalesShiftComputerName
          If strfldSalesShiftNote Is Nothing Then
            scCommand.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = strfldSalesShiftNote
          End If
          If Not blnfldSalesShiftExported.HasValue Then
            scCommand.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = blnfldSalesShiftExported
          End If

          scCommand.ExecuteNonQuery()

        End Using

        Return

      Catch ex As System.Threading.ThreadAbortException
        Trace.Exception(ex)
        Throw
      Catch ex As Exception
        Trace.Exception(ex)
        Throw New ApplicationException("clsDbSalesShift.Update: Error updating record in table ""SalesShift"": " & ex.Message, ex)
      End Try

    End Using

  End Sub

  ''' <summary>
  ''' Row-based full update on the caller's open connection. It has the same no-transaction
  ''' requirement as the typed overload above, and it writes every value in drRow, DBNull included.
  ''' </summary>
  Friend Shared Sub Update(ByVal scConnection As SqlConnection,
                           ByVal drRow As clsDbSalesShift.clsDrSalesShift)

    Using Trace As New modPerformance.TraceObject

      Try

        Dim strSQL As String =
          "UPDATE [SalesShift] SET " &
            "[fldSalesShiftOpenDate] = @fldSalesShiftOpenDate, " &
            "[fldSalesShiftCloseDate] = @fldSalesShiftCloseDate, " &
            "[fldSalesShiftClosed] = @fldSalesShiftClosed, " &
            "[fldSalesShiftComputerName] = @fldSalesShiftComputerName, " &
            "[fldSalesShiftNote] = @fldSalesShiftNote, " &
            "[fldSalesShiftExported] = @fldSalesShiftExported" &
          " WHERE " &
            "[fldSalesShiftID] = @fldSalesShiftID"

        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)

          scCommand.CommandTimeout = 60

          scCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
          scCommand.Parameters.Add("@fldSalesShiftOpenDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSalesShiftOpenDate)
          scCommand.Parameters.Add("@fldSalesShiftCloseDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSalesShiftCloseDate)
          scCommand.Parameters.Add("@fldSalesShiftClosed", SqlDbType.Bit).Value = drRow(FieldNamefldSalesShiftClosed)
          scCommand.Parameters.Add("@fldSalesShiftComputerName", SqlDbType.VarChar).Value = drRow(FieldNamefldSalesShiftComputerName)
          scCommand.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = drRow(FieldNamefldSalesShiftNote)
          scCommand.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = drRow(FieldNamefldSalesShiftExported)

          scCommand.ExecuteNonQuery()

        End Using

        Return

      Catch ex As System.Threading.ThreadAbortException
        Trace.Exception(ex)
        Throw
      Catch ex As Exception
        Trace.Exception(ex)
        Throw New ApplicationException("clsDbSalesShift.Update: Error updating record in table ""SalesShift"": " & ex.Message, ex)
      End Try

    End Using

  End Sub

  ''' <summary>
  ''' Partial update on the caller's open connection; the SET list is built from the parameter names
  ''' exactly as in the overload that opens its own connection, with the same rules on empty input
  ''' and on parameter reuse.
  ''' </summary>
  Friend Shared Sub Update(ByVal scConnection As SqlConnection,
                           ByVal lngfldSalesShiftID As Long,
                           ByVal ParamArray aspParams() As SqlParameter)

    Using Trace As New modPerformance.TraceObject

      Dim strSQL As String
      Dim astrParamDefinitions As New List(Of String)()

      Try

        'Add all passed parameters to strSQL
        For Each spParam As SqlParameter In aspParams
          ' A name without '@' would produce a column reference that matches no parameter
          ' placeholder, so it is refused before any SQL is built.
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          ' For example, the parameter @fldSalesShiftExported becomes the fragment
          ' "[fldSalesShiftExported] = @fldSalesShiftExported".
          astrParamDefinitions.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
        Next
        strSQL = "UPDATE [SalesShift] SET " & String.Join(", ", astrParamDefinitions.ToArray()) &
                 " WHERE " & "[fldSalesShiftID] = @fldSalesShiftID"

        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)

          scCommand.CommandTimeout = 60

          scCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
          ' The key parameter is added first, then the caller's parameters, whose names must match
          ' the placeholders built above.
          scCommand.Parameters.AddRange(aspParams)

          scCommand.ExecuteNonQuery()

        End Using

        Return

      Catch ex As System.Threading.ThreadAbortException
        Trace.Exception(ex)
        Throw
      Catch ex As Exception
        Trace.Exception(ex)
        Throw New ApplicationException("clsDbSalesShift.Update: Error updating record in table ""SalesShift"": " & ex.Message, ex)
      End Try

    End Using

  End Sub

#End Region

End Class
