' Writes refund records to the SaleProductRefunds table, as single-row INSERT and UPDATE
' statements with parameters. The insert overloads come in three groups. Some open and close their
' own connection from g_strConnectionString. Some run on a connection the caller passes in, and
' the rest also enlist a caller-supplied SqlTransaction. Auto-key variants leave
' SaleProductRefundID out of the INSERT and then read the generated key back with SELECT
' @@Identity on the same connection. Manual-key variants send the key themselves. Every method
' runs inside a TraceObject, logs any exception, rethrows ThreadAbortException unchanged and wraps
' other errors in an ApplicationException that names the table.
Option Explicit On
Imports Valtatia.Logging
Imports Valtatia.PropertyGridEditors
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSaleProductRefunds
#Region " Fields "
  ''' <summary>
  ''' Column names of SaleProductRefunds; the row-based methods use them as keys into the
  ''' clsDrSaleProductRefunds indexer, so each name must match both the table column and the row's
  ''' field name.
  ''' </summary>
  Public Const FieldNameSaleProductRefundID As String = "SaleProductRefundID"
  ''' <summary>
  ''' The Parameters.Add calls below write SqlDbType.Int and SqlDbType.NVarChar literally rather
  ''' than reading these type constants, so a column type change has to be made in both places.
  ''' </summary>
  Public Const FieldTypeSaleProductRefundID As SqlDbType = SqlDbType.Int
  Public Const FieldNameSaleID As String = "SaleID"
  Public Const FieldTypeSaleID As SqlDbType = SqlDbType.Int
  Public Const FieldNameSaleProductID As String = "SaleProductID"
  Public Const FieldTypeSaleProductID As SqlDbType = SqlDbType.Int
  Public Const FieldNameRefundReason As String = "RefundReason"
  Public Const FieldTypeRefundReason As SqlDbType = SqlDbType.NVarChar
#End Region
#Region " Methods "
  ''' <summary>
  ''' Inserts one row on a connection opened just for this call and returns the key the database
  ''' generated for it; with no transaction, the row is committed as soon as the statement runs.
  ''' </summary>
  Friend Shared Function Insert( _
                              ByVal intSaleID As Int32, _
                              ByVal intSaleProductID As Int32, _
                              ByVal strRefundReason As String _
                              ) As Int32
    ' The TraceObject lives for the whole call, so the Catch blocks below can hand it the
    ' exception before the Using block disposes it.
    Using objPerformanceTracing As New TraceObject

      Try

        Dim strSQL As String = "INSERT INTO [SaleProductRefunds] " & _
              "([SaleID], [SaleProductID], [RefundReason]) " & _
              "VALUES (@SaleID, @SaleProductID, @RefundReason)"

        Dim intNewKey As Integer
        ' A new connection per call means this insert cannot share a transaction with other work
        ' the caller is doing; use the overloads that take a connection and SqlTransaction for
        ' that.
        Using conConnection As New SqlConnection(g_strConnectionString)
          conConnection.Open()

          Using cmdInsert As New SqlCommand(strSQL, conConnection)
            ' Sixty seconds, double the ADO.NET default of 30, before the command is abandoned
            ' with a timeout error.
            cmdInsert.CommandTimeout = 60
            cmdInsert.Parameters.Add("@SaleID", SqlDbType.Int).Value = intSaleID
            cmdInsert.Parameters.Add("@SaleProductID", SqlDbType.Int).Value = intSaleProductID
            ' No size is given for the NVarChar parameter, so ADO.NET takes the length from the
            ' string value at execution time.
            cmdInsert.Parameters.Add("@RefundReason", SqlDbType.NVarChar).Value = strRefundReason

            cmdInsert.ExecuteNonQuery()
          End Using

          ' @@Identity is scoped to the session, so this query must run on the same open
          ' connection as the INSERT; on a different connection it would not see this insert's
          ' key.
          Using cmdNewKey As New SqlCommand("SELECT @@Identity", conConnection)
            cmdNewKey.CommandTimeout = 60
            ' @@Identity comes back as a numeric value (a Decimal in .NET), so CInt narrows it,
            ' e.g. 41D becomes 41. If no identity value was produced, the result is DBNull and
            ' CInt throws, which the Catch below wraps.
            intNewKey = CInt(cmdNewKey.ExecuteScalar)
          End Using

          ' Closing explicitly is redundant with the End Using that follows, which also closes the
          ' connection through Dispose.
          conConnection.Close()
        End Using

        Return intNewKey

      Catch exp As System.Threading.ThreadAbortException
        objPerformanceTracing.Exception(exp)
        Throw
      Catch exp As Exception
        objPerformanceTracing.Exception(exp)
        ' The original exception is kept as InnerException, and its message is appended so the
        ' wrapper text alone shows the database error.
        Throw New ApplicationException("clsDbSaleProductRefunds.Insert: Error inserting record to table ""SaleProductRefunds"": " & exp.Message, exp)
      End Try

    End Using
  End Function

  ''' <summary>
  ''' Manual-key form on its own connection: the caller chooses SaleProductRefundID and nothing is
  ''' read back, so this is a Sub rather than a Function.
  ''' </summary>
  Friend Shared Sub Insert( _
                              ByVal intSaleProductRefundID As Int32, _
                              ByVal intSaleID As Int32, _
                              ByVal intSaleProductID As Int32, _
                              ByVal strRefundReason As String _
                              )
    Using objPerformanceTracing As New TraceObject

      Try

        Dim strSQL As String = "INSERT INTO [SaleProductRefunds] " & _
              "([SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason]) " & _
              "VALUES (@SaleProductRefundID, @SaleID, @SaleProductID, @RefundReason)"

        Using conConnection As New SqlConnection(g_strConnectionString)
          conConnection.Open()

          Using cmdInsert As New SqlCommand(strSQL, conConnection)
            cmdInsert.CommandTimeout = 60
            ' The key is sent explicitly in the column list, unlike the auto-key INSERT, which
            ' leaves it for the database to generate.
            cmdInsert.Parameters.Add("@SaleProductRefundID", SqlDbType.Int).Value = intSaleProductRefundID
            cmdInsert.Parameters.Add("@SaleID", SqlDbType.Int).Value = intSaleID
            cmdInsert.Parameters.Add("@SaleProductID", SqlDbType.Int).Value = intSaleProductID
            cmdInsert.Parameters.Add("@RefundReason", SqlDbType.NVarChar).Value = strRefundReason

            cmdInsert.ExecuteNonQuery()
          End Using

          conConnection.Close()
        End Using
        Return
      Catch exp As System.Threading.ThreadAbortException
        objPerformanceTracing.Exception(exp)
        Throw
      Catch exp As Exception
        objPerformanceTracing.Exception(exp)
        Throw New ApplicationException("clsDbSaleProductRefunds.Insert: Error inserting record to table ""SaleProductRefunds"": " & exp.Message, exp)
      End Try

    End Using
  End Sub

  ''' <summary>
  ''' Row-based auto-key insert: it reads SaleID, SaleProductID and RefundReason from drRow, then
  ''' stores the generated key back into the same row object, so the caller sees the new ID without
  ''' a return value.
  ''' </summary>
  Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDrSaleProductRefunds)
    Using objPerformanceTracing As New TraceObject

      Try

        Dim strSQL As String = "INSERT INTO [SaleProductRefunds] " & _
              "([SaleID], [SaleProductID], [RefundReason]) " & _
              "VALUES (@SaleID, @SaleProductID, @RefundReason)"

        Using conConnection As New SqlConnection(g_strConnectionString)
          conConnection.Open()

          Using cmdInsert As New SqlCommand(strSQL, conConnection)
            cmdInsert.CommandTimeout = 60
            ' Values go straight from the row indexer into the parameters with no conversion, so
            ' whatever the row holds for each column, DBNull included, is what gets sent.
            cmdInsert.Parameters.Add("@SaleID", SqlDbType.Int).Value = drRow(FieldNameSaleID)
            cmdInsert.Parameters.Add("@SaleProductID", SqlDbType.Int).Value = drRow(FieldNameSaleProductID)
            cmdInsert.Parameters.Add("@RefundReason", SqlDbType.NVarChar).Value = drRow(FieldNameRefundReason)

            cmdInsert.ExecuteNonQuery()
          End Using

          Using cmdNewKey As New SqlCommand("SELECT @@Identity", conConnection)
            cmdNewKey.CommandTimeout = 60
            ' The @@Identity result is assigned as returned, without the CInt used in the scalar
            ' overloads, so how it becomes an integer depends on the row's own setter.
            drRow(FieldNameSaleProductRefundID) = cmdNewKey.ExecuteScalar
          End Using

          conConnection.Close()
        End Using
        Return
      Catch exp As System.Threading.ThreadAbortException
        objPerformanceTracing.Exception(exp)
        Throw
      Catch exp As Exception
        objPerformanceTracing.Exception(exp)
        Throw New ApplicationException("clsDbSaleProductRefunds.InsertAutoKeys: Error inserting record to table ""SaleProductRefunds"": " & exp.Message, exp)
      End Try

    End Using
  End Sub

  ''' <summary>
  ''' Row-based manual-key insert on its own connection: drRow must already hold
  ''' SaleProductRefundID, because the key is inserted together with the other columns and the row
  ''' is not modified.
  ''' </summary>
  Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrSaleProductRefunds)
    Using objPerformanceTracing As New TraceObject

      Try

        Dim strSQL As String = "INSERT INTO [SaleProductRefunds] " & _
              "([SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason]) " & _
              "VALUES (@SaleProductRefundID, @SaleID, @SaleProductID, @RefundReason)"

        Using conConnection As New SqlConnection(g_strConnectionString)
          conConnection.Open()

          Using cmdInsert As New SqlCommand(strSQL, conConnection)
            cmdInsert.CommandTimeout = 60
            ' The key is taken from the row as it stands; nothing here checks that it has been set
            ' or is unique, so a clash surfaces as a database error, which the Catch wraps.
            cmdInsert.Parameters.Add("@SaleProductRefundID", SqlDbType.Int).Value = drRow(FieldNameSaleProductRefundID)
            cmdInsert.Parameters.Add("@SaleID", SqlDbType.Int).Value = drRow(FieldNameSaleID)
            cmdInsert.Parameters.Add("@SaleProductID", SqlDbType.Int).Value = drRow(FieldNameSaleProductID)
            cmdInsert.Parameters.Add("@RefundReason", SqlDbType.NVarChar).Value = drRow(FieldNameRefundReason)

            cmdInsert.ExecuteNonQuery()
          End Using

          conConnection.Close()
        End Using
        Return
      Catch exp As System.Threading.ThreadAbortException
        objPerformanceTracing.Exception(exp)
        Throw
      Catch exp As Exception
        objPerformanceTracing.Exception(exp)
        Throw New ApplicationException("clsDbSaleProductRefunds.Insert: Error inserting record to table ""SaleProductRefunds"": " & exp.Message, exp)
      End Try

    End Using
  End Sub

  ''' <summary>
  ''' Same as the first Insert, but on scConnection, which the caller owns: it must already be open,
  ''' and this method neither opens, closes nor disposes it.
  ''' </summary>
  Friend Shared Function Insert( _
                              ByVal scConnection As SqlConnection, _
                              ByVal intSaleID As Int32, _
                              ByVal intSaleProductID As Int32, _
                              ByVal strRefundReason As String _
                              ) As Int32
    Using objPerformanceTracing As New TraceObject
      Try

        Dim strSQL As String = "INSERT INTO [SaleProductRefunds] " & _
              "([SaleID], [SaleProductID], [RefundReason]) " & _
              "VALUES (@SaleID, @SaleProductID, @RefundReason)"

        Dim intNewKey As Integer

        Using cmdInsert As New SqlCommand(strSQL, scConnection)
          cmdInsert.CommandTimeout = 60
          cmdInsert.Parameters.Add("@SaleID", SqlDbType.Int).Value = intSaleID
          cmdInsert.Parameters.Add("@SaleProductID", SqlDbType.Int).Value = intSaleProductID
          cmdInsert.Parameters.Add("@RefundReason", SqlDbType.NVarChar).Value = strRefundReason

          cmdInsert.ExecuteNonQuery()
        End Using

        ' Reusing scConnection for the key query keeps it in the same session as the INSERT above,
        ' which is what lets @@Identity return this row's key.
        Using cmdNewKey As New SqlCommand("SELECT @@Identity", scConnection)
          cmdNewKey.CommandTimeout = 60
          intNewKey = CInt(cmdNewKey.ExecuteScalar)
        End Using

        Return intNewKey

      Catch exp As System.Threading.ThreadAbortException
        objPerformanceTracing.Exception(exp)
        Throw
      Catch exp As Exception
        objPerformanceTracing.Exception(exp)
        Throw New ApplicationException("clsDbSaleProductRefunds.Insert: Error inserting record to table ""SaleProductRefunds"": " & exp.Message, exp)
      End Try

    End Using
  End Function

  ''' <summary>
  ''' Manual-key insert on a connection the caller has already opened; the caller keeps
  ''' responsibility for that connection's lifetime.
  ''' </summary>
  Friend Shared Sub Insert( _
                              ByVal scConnection As SqlConnection, _
                              ByVal intSaleProductRefundID As Int32, _
                              ByVal intSaleID As Int32, _
                              ByVal intSaleProductID As Int32, _
                              ByVal strRefundReason As String _
                              )
    Using objPerformanceTracing As New TraceObject
      Try

        Dim strSQL As String = "INSERT INTO [SaleProductRefunds] " & _
              "([SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason]) " & _
              "VALUES (@SaleProductRefundID, @SaleID, @SaleProductID, @RefundReason)"

        ' Because scConnection is shared, any transaction the caller has started on it must be
        ' passed through the transaction overloads; a command created without it fails on a
        ' connection with a pending local transaction.
        Using cmdInsert As New SqlCommand(strSQL, scConnection)
          cmdInsert.CommandTimeout = 60
          cmdInsert.Parameters.Add("@SaleProductRefundID", SqlDbType.Int).Value = intSaleProductRefundID
          cmdInsert.Parameters.Add("@SaleID", SqlDbType.Int).Value = intSaleID
          cmdInsert.Parameters.Add("@SaleProductID", SqlDbType.Int).Value = intSaleProductID
          cmdInsert.Parameters.Add("@RefundReason", SqlDbType.NVarChar).Value = strRefundReason

          cmdInsert.ExecuteNonQuery()
        End Using
        Return
      Catch exp As System.Threading.ThreadAbortException
        objPerformanceTracing.Exception(exp)
        Throw
      Catch exp As Exception
        objPerformanceTracing.Exception(exp)
        Throw New ApplicationException("clsDbSaleProductRefunds.Insert: Error inserting record to table ""SaleProductRefunds"": " & exp.Message, exp)
      End Try

    End Using
  End Sub

  ''' <summary>
  ''' Auto-key row insert on a caller-owned open connection; the generated key is written back into
  ''' drRow, as in the self-connecting version.
  ''' </summary>
  Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrSaleProductRefunds)
    Using objPerformanceTracing As New TraceObject
      Try

        Dim strSQL As String = "INSERT INTO [SaleProductRefunds] " & _
              "([SaleID], [SaleProductID], [RefundReason]) " & _
              "VALUES (@SaleID, @SaleProductID, @RefundReason)"

        Using cmdInsert As New SqlCommand(strSQL, scConnection)
          cmdInsert.CommandTimeout = 60
          cmdInsert.Parameters.Add("@SaleID", SqlDbType.Int).Value = drRow(FieldNameSaleID)
          cmdInsert.Parameters.Add("@SaleProductID", SqlDbType.Int).Value = drRow(FieldNameSaleProductID)
          cmdInsert.Parameters.Add("@RefundReason", SqlDbType.NVarChar).Value = drRow(FieldNameRefundReason)

          cmdInsert.ExecuteNonQuery()
        End Using

        Using cmdNewKey As New SqlCommand("SELECT @@Identity", scConnection)
          cmdNewKey.CommandTimeout = 60
          ' The key query runs on the same connection as the INSERT, so the session-scoped
          ' @@Identity matches the row just written.
          drRow(FieldNameSaleProductRefundID) = cmdNewKey.ExecuteScalar
        End Using
        Return
      Catch exp As System.Threading.ThreadAbortException
        objPerformanceTracing.Exception(exp)
        Throw
      Catch exp As Exception
        objPerformanceTracing.Exception(exp)
        Throw New ApplicationException("clsDbSaleProductRefunds.InsertAutoKeys: Error inserting record to table ""SaleProductRefunds"": " & exp.Message, exp)
      End Try

    End Using
  End Sub

  ''' <summary>
  ''' Manual-key row insert on a caller-owned open connection; the key comes from drRow and the row
  ''' is not changed.
  ''' </summary>
  Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrSaleProductRefunds)
    Using objPerformanceTracing As New TraceObject
      Try

        Dim strSQL As String = "INSERT INTO [SaleProductRefunds] " & _
              "([SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason]) " & _
              "VALUES (@SaleProductRefundID, @SaleID, @SaleProductID, @RefundReason)"

        Using cmdInsert As New SqlCommand(strSQL, scConnection)
          cmdInsert.CommandTimeout = 60
          cmdInsert.Parameters.Add("@SaleProductRefundID", SqlDbType.Int).Value = drRow(FieldNameSaleProductRefundID)
          cmdInsert.Parameters.Add("@SaleID", SqlDbType.Int).Value = drRow(FieldNameSaleID)
          cmdInsert.Parameters.Add("@SaleProductID", SqlDbType.Int).Value = drRow(FieldNameSaleProductID)
          cmdInsert.Parameters.Add("@RefundReason", SqlDbType.NVarChar).Value = drRow(FieldNameRefundReason)

          cmdInsert.ExecuteNonQuery()
        End Using
        Return
      Catch exp As System.Threading.ThreadAbortException
        objPerformanceTracing.Exception(exp)
        Throw
      Catch exp As Exception
        objPerformanceTracing.Exception(exp)
        Throw New ApplicationException("clsDbSaleProductRefunds.Insert: Error inserting record to table ""SaleProductRefunds"": " & exp.Message, exp)
      End Try

    End Using
  End Sub

  ''' <summary>
  ''' Auto-key insert inside the caller's transaction; the row and its key are only permanent once
  ''' the caller commits, and a rollback removes the row even though its key has already been
  ''' returned.
  ''' </summary>
  Friend Shared Function Insert( _
                              ByVal scConnection As SqlConnection, _
                              ByVal stTransaction As SqlTransaction, _
                              ByVal intSaleID As Int32, _
                              ByVal intSaleProductID As Int32, _
                              ByVal strRefundReason As String _
                              ) As Int32
    Using objPerformanceTracing As New TraceObject
      Try

        Dim strSQL As String = "INSERT INTO [SaleProductRefunds] " & _
              "([SaleID], [SaleProductID], [RefundReason]) " & _
              "VALUES (@SaleID, @SaleProductID, @RefundReason)"

        Dim intNewKey As Integer

        ' Both commands get stTransaction because ADO.NET refuses to run a command on a connection
        ' with a pending local transaction unless that transaction is assigned to the command.
        Using cmdInsert As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdInsert.CommandTimeout = 60
          cmdInsert.Parameters.Add("@SaleID", SqlDbType.Int).Value = intSaleID
          cmdInsert.Parameters.Add("@SaleProductID", SqlDbType.Int).Value = intSaleProductID
          cmdInsert.Parameters.Add("@RefundReason", SqlDbType.NVarChar).Value = strRefundReason

          cmdInsert.ExecuteNonQuery()
        End Using

        ' The identity query joins the same transaction and session, so it sees the insert above
        ' before it is committed.
        Using cmdNewKey As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
          cmdNewKey.CommandTimeout = 60
          ' Same conversion as the non-transactional overload: a numeric result such as 41D
          ' becomes 41, and DBNull makes CInt throw.
          intNewKey = CInt(cmdNewKey.ExecuteScalar)
        End Using

        Return intNewKey

      Catch exp As System.Threading.ThreadAbortException
        objPerformanceTracing.Exception(exp)
        Throw
      Catch exp As Exception
        objPerformanceTracing.Exception(exp)
        Throw New ApplicationException("clsDbSaleProductRefunds.Insert: Error inserting record to table ""SaleProductRefunds"": " & exp.Message, exp)
      End Try

    End Using
  End Function

  ''' <summary>
  ''' Manual-key insert inside the caller's transaction; the method neither commits nor rolls back,
  ''' so on an exception the caller decides what happens to the transaction.
  ''' </summary>
  Friend Shared Sub Insert( _
                              ByVal scConnection As SqlConnection, _
                              ByVal stTransaction As SqlTransaction, _
                              ByVal intSaleProductRefundID As Int32, _
                              ByVal intSaleID As Int32, _
                              ByVal intSaleProductID As Int32, _
                              ByVal strRefundReason As String _
                              )
    Using objPerformanceTracing As New TraceObject
      Try

        Dim strSQL As String = "INSERT INTO [SaleProductRefunds] " & _
              "([SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason]) " & _
              "VALUES (@SaleProductRefundID, @SaleID, @SaleProductID, @RefundReason)"

        Using cmdInsert As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdInsert.CommandTimeout = 60
          cmdInsert.Parameters.Add("@SaleProductRefundID", SqlDbType.Int).Value = intSaleProductRefundID
          cmdInsert.Parameters.Add("@SaleID", SqlDbType.Int).Value = intSaleID
          cmdInsert.Parameters.Add("@SaleProductID", SqlDbType.Int).Value = intSaleProductID
          cmdInsert.Parameters.Add("@RefundReason", SqlDbType.NVarChar).Value = strRefundReason

          cmdInsert.ExecuteNonQuery()
        End Using
        Return
      Catch exp As System.Threading.ThreadAbortException
        objPerformanceTracing.Exception(exp)
        Throw
      Catch exp As Exception
        objPerformanceTracing.Exception(exp)
        Throw New ApplicationException("clsDbSaleProductRefunds.Insert: Error inserting record to table ""SaleProductRefunds"": " & exp.Message, exp)
      End Try

    End Using
  End Sub

  ''' <summary>
  ''' Auto-key row insert inside the caller's transaction; the key is written into drRow before
  ''' commit, so after a rollback the row object still holds a key that no longer exists in the
  ''' table.
  ''' </summary>
  Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrSaleProductRefunds)
    Using objPerformanceTracing As New TraceObject
      Try

        Dim strSQL As String = "INSERT INTO [SaleProductRefunds] " & _
              "([SaleID], [SaleProductID], [RefundReason]) " & _
              "VALUES (@SaleID, @SaleProductID, @RefundReason)"

        Using cmdInsert As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdInsert.CommandTimeout = 60
          cmdInsert.Parameters.Add("@SaleID", SqlDbType.Int).Value = drRow(FieldNameSaleID)
          cmdInsert.Parameters.Add("@SaleProductID", SqlDbType.Int).Value = drRow(FieldNameSaleProductID)
          cmdInsert.Parameters.Add("@RefundReason", SqlDbType.NVarChar).Value = drRow(FieldNameRefundReason)

          cmdInsert.ExecuteNonQuery()
        End Using

        Using cmdNewKey As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
          cmdNewKey.CommandTimeout = 60
          ' The raw @@Identity value goes into the row unconverted, as in the other row-based
          ' auto-key variants.
          drRow(FieldNameSaleProductRefundID) = cmdNewKey.ExecuteScalar
        End Using
        Return
      Catch exp As System.Threading.ThreadAbortException
        objPerformanceTracing.Exception(exp)
        Throw
      Catch exp As Exception
        objPerformanceTracing.Exception(exp)
        Throw New ApplicationException("clsDbSaleProductRefunds.InsertAutoKeys: Error inserting record to table ""SaleProductRefunds"": " & exp.Message, exp)
      End Try

    End Using
  End Sub

  ''' <summary>
  ''' Manual-key row insert inside the caller's transaction, reading all four columns, the key
  ''' included, from drRow.
  ''' </summary>
  Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrSaleProductRefunds)
    Using objPerformanceTracing As New TraceObject
      Try

        Dim strSQL As String = "INSERT INTO [SaleProductRefunds] " & _
              "([SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason]) " & _
              "VALUES (@SaleProductRefundID, @SaleID, @SaleProductID, @RefundReason)"

        Using cmdInsert As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdInsert.CommandTimeout = 60
          cmdInsert.Parameters.Add("@SaleProductRefundID", SqlDbType.Int).Value = drRow(FieldNameSaleProductRefundID)
          cmdInsert.Parameters.Add("@SaleID", SqlDbType.Int).Value = drRow(FieldNameSaleID)
          cmdInsert.Parameters.Add("@SaleProductID", SqlDbType.Int).Value = drRow(FieldNameSaleProductID)
          cmdInsert.Parameters.Add("@RefundReason", SqlDbType.NVarChar).Value = drRow(FieldNameRefundReason)

          cmdInsert.ExecuteNonQuery()
        End Using
        Return
      Catch exp As System.Threading.ThreadAbortException
        objPerformanceTracing.Exception(exp)
        Throw
      Catch exp As Exception
        objPerformanceTracing.Exception(exp)
        Throw New ApplicationException("clsDbSaleProductRefunds.Insert: Error inserting record to table ""SaleProductRefunds"": " & exp.Message, exp)
      End Try

    End Using
  End Sub

  ''' <summary>
  ''' Overwrites SaleID, SaleProductID and RefundReason of the row whose SaleProductRefundID
  ''' matches, on a connection opened just for this call; the key itself is never changed.
  ''' </summary>
  Friend Shared Sub Update( _
                                ByVal intSaleProductRefundID As Int32, _
                                ByVal intSaleID As Int32, _
                                ByVal intSaleProductID As Int32, _
                                ByVal strRefundReason As String _
                                )

    Using objPerformanceTracing As New TraceObject
      Try

        ' Every non-key column is set on each call, so a caller changing one field must still pass
        ' the current values of the others.
        Dim strSQL As String = "UPDATE [SaleProductRefunds] SET " & _
              "[SaleID] = @SaleID, [SaleProductID] = @SaleProductID, [RefundReason] = @RefundReason " & _
              "WHERE [SaleProductRefundID] = @SaleProductRefundID"

        Using conConnection As New SqlConnection(g_strConnectionString)
          conConnection.Open()

          Using cmdUpdate As New SqlCommand(strSQL, conConnection)
            cmdUpdate.CommandTimeout = 60
            cmdUpdate.Parameters.Add("@SaleProductRefundID", SqlDbType.Int).Value = intSaleProductRefundID
            cmdUpdate.Parameters.Add("@SaleID", SqlDbType.Int).Value = intSaleID
            cmdUpdate.Parameters.Add("@SaleProductID", SqlDbType.Int).Value = intSaleProductID
            cmdUpdate.Parameters.Add("@RefundReason", SqlDbType.NVarChar).Value = strRefundReason

            ' The affected-row count is discarded, so an ID that matches no row updates nothing
            ' and raises no error.
            cmdUpdate.ExecuteNonQuery()
          End Using

          conConnection.Close()
        End Using
        Return
      Catch exp As System.Threading.ThreadAbortException
        objPerformanceTracing.Exception(exp)
        Throw
      Catch exp As Exception
        objPerformanceTracing.Exception(exp)
        Throw New ApplicationException("clsDbSaleProductRefunds.Update: Error updating record in table ""SaleProductRefunds"": " & exp.Message, exp)
      End Try

    End Using
  End Sub

  ''' <summary>
  ''' Row-based update: the WHERE clause takes the key from drRow and the SET values take its other
  ''' three columns, each read through the column-name constants.
  ''' </summary>
  Friend Shared Sub Update(ByVal drRow As clsDrSaleProductRefunds)
    Using objPerformanceTracing As New TraceObject
      Try

        Dim strSQL As String = "UPDATE [SaleProductRefunds] SET " & _
              "[SaleID] = @SaleID, [SaleProductID] = @SaleProductID, [RefundReason] = @RefundReason " & _
              "WHERE [SaleProductRefundID] = @SaleProductRefundID"

        Using conConnection As New SqlConnection(g_strConnectionString)
          conConnection.Open()

          Using cmdUpdate As New SqlCommand(strSQL, conConnection)
            cmdUpdate.CommandTimeout = 60
            ' Whatever drRow holds for the key selects the target row, so the row must carry the
            ' database key, for instance one written back by InsertAutoKeys, for this update to
            ' reach anything.
            cmdUpdate.Parameters.Add("@SaleProductRefundID", SqlDbType.Int).Value = drRow(FieldNameSaleProductRefundID)
            cmdUpdate.Parameters.Add("@SaleID", SqlDbType.Int).Value = drRow(FieldNameSaleID)
            cmdUpdate.Parameters.Add("@SaleProductID", SqlDbType.Int).Value = drRow(FieldNameSaleProductID)
            cmdUpdate.Parameters.Add("@RefundReason", SqlDbType.NVarChar).Value = drRow(FieldNameRefundReason)

            cmdUpdate.ExecuteNonQuery()
          End Using

          conConnection.Close()
        End Using
        Return
      Catch exp As System.Threading.ThreadAbortException
        objPerformanceTracing.Exception(exp)
        Throw
      Catch exp As Exception
        objPerformanceTracing.Exception(exp)
        Throw New ApplicationException("clsDbSaleProductRefunds.Update: Error updating record in table ""SaleProductRefunds"": " & exp.Message, exp)
      End Try

    End Using
  End Sub

#End Region
End Class
