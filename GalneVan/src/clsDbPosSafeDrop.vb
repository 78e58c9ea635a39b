Imports System.Data.SqlClient

''' <summary>
''' Data access methods for table "PosSafeDrop"
''' </summary>
''' <remarks></remarks>
Partial Public NotInheritable Class clsDbPosSafeDrop

  ''' <summary>Name of the database column the data in <see cref="clsDrPosSafeDrop.SafeDropGuid"/> is stored in.</summary>
  ''' <remarks>
  ''' Database definition:
  ''' <list type="bullet">
  ''' <item>Type: UniqueIdentifier</item>
  ''' <item>Default value: newid()</item>
  ''' <item>Primary key</item>
  ''' </list>
  ''' </remarks>
  Public Const FieldNameSafeDropGuid As String = "SafeDropGuid"

  ''' <summary>Type of the database column the data in <see cref="clsDrPosSafeDrop.SafeDropGuid"/> is stored in.</summary>
  Public Const FieldTypeSafeDropGuid As SqlDbType = SqlDbType.UniqueIdentifier

  ''' <summary>Name of the database column the data in <see cref="clsDrPosSafeDrop.SafeDropDate"/> is stored in.</summary>
  ''' <remarks>
  ''' Database definition:
  ''' <list type="bullet">
  ''' <item>Type: DateTime</item>
  ''' <item>Default value: (getdate())</item>
  ''' </list>
  ''' </remarks>
  Public Const FieldNameSafeDropDate As String = "SafeDropDate"

  ''' <summary>Type of the database column the data in <see cref="clsDrPosSafeDrop.SafeDropDate"/> is stored in.</summary>
  Public Const FieldTypeSafeDropDate As SqlDbType = SqlDbType.DateTime

  ''' <summary>Name of the database column the data in <see cref="clsDrPosSafeDrop.SafeDropShiftID"/> is stored in.</summary>
  ''' <remarks>
  ''' Database definition:
  ''' <list type="bullet">
  ''' <item>Type: BigInt</item>
  ''' </list>
  ''' </remarks>
  Public Const FieldNameSafeDropShiftID As String = "SafeDropShiftID"

  ''' <summary>Type of the database column the data in <see cref="clsDrPosSafeDrop.SafeDropShiftID"/> is stored in.</summary>
  Public Const FieldTypeSafeDropShiftID As SqlDbType = SqlDbType.BigInt

  ''' <summary>Name of the database column the data in <see cref="clsDrPosSafeDrop.SafeDropUser"/> is stored in.</summary>
  ''' <remarks>
  ''' Database definition:
  ''' <list type="bullet">
  ''' <item>Type: VarChar</item>
  ''' <item>Length: 100</item>
  ''' </list>
  ''' </remarks>
  Public Const FieldNameSafeDropUser As String = "SafeDropUser"

  ''' <summary>Type of the database column the data in <see cref="clsDrPosSafeDrop.SafeDropUser"/> is stored in.</summary>
  Public Const FieldTypeSafeDropUser As SqlDbType = SqlDbType.VarChar

  ''' <summary>Name of the database column the data in <see cref="clsDrPosSafeDrop.SafeDropTerminal"/> is stored in.</summary>
  ''' <remarks>
  ''' Database definition:
  ''' <list type="bullet">
  ''' <item>Type: VarChar</item>
  ''' <item>Length: 100</item>
  ''' <item>Default value: @@servername</item>
  ''' </list>
  ''' </remarks>
  Public Const FieldNameSafeDropTerminal As String = "SafeDropTerminal"

  ''' <summary>Type of the database column the data in <see cref="clsDrPosSafeDrop.SafeDropTerminal"/> is stored in.</summary>
  Public Const FieldTypeSafeDropTerminal As SqlDbType = SqlDbType.VarChar

  ''' <summary>Name of the database column the data in <see cref="clsDrPosSafeDrop.SafeDropAmount"/> is stored in.</summary>
  ''' <remarks>
  ''' Database definition:
  ''' <list type="bullet">
  ''' <item>Type: Money</item>
  ''' </list>
  ''' </remarks>
  Public Const FieldNameSafeDropAmount As String = "SafeDropAmount"

  ''' <summary>Type of the database column the data in <see cref="clsDrPosSafeDrop.SafeDropAmount"/> is stored in.</summary>
  Public Const FieldTypeSafeDropAmount As SqlDbType = SqlDbType.Money

#Region " INSERT "

#Region " Insert "

  ''' <summary>
  ''' Add a row to the table "PosSafeDrop"
  ''' </summary>
  ''' <param name="guidSafeDropGuid">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropGuid"/></param>
  ''' <param name="dtSafeDropDate">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropDate"/> (optional)</param>
  ''' <param name="lngSafeDropShiftID">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropShiftID"/> (optional)</param>
  ''' <param name="strSafeDropUser">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropUser"/> (optional)</param>
  ''' <param name="strSafeDropTerminal">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropTerminal"/> (optional)</param>
  ''' <param name="decSafeDropAmount">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropAmount"/> (optional)</param>
  ''' <remarks>
  ''' Before using this function, you should determine if it needs modifications to handle null values.
  ''' </remarks>
  Friend Shared Sub Insert( _
    ByVal guidSafeDropGuid As Guid, _
    ByVal dtSafeDropDate As DateTime, _
    ByVal lngSafeDropShiftID As Long, _
    ByVal strSafeDropUser As String, _
    ByVal strSafeDropTerminal As String, _
    ByVal decSafeDropAmount As Decimal _
  )
    Using objPerformanceTracer As New TraceObject()

      Try

        Dim cmdSql As New System.Text.StringBuilder
        cmdSql.Append("INSERT INTO [PosSafeDrop] (")
        ' The column list and the VALUES list must stay in the same order. The parameters
        ' themselves bind by name, so the order of the Parameters.Add calls does not matter.
        cmdSql.Append("[SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount]")
        cmdSql.Append(") VALUES (")
        cmdSql.Append("@SafeDropGuid, @SafeDropDate, @SafeDropShiftID, @SafeDropUser, @SafeDropTerminal, @SafeDropAmount")
        cmdSql.Append(")")

        ' Each call opens its own connection, so the statement commits on its own and cannot join
        ' other statements in one transaction. The overloads taking a connection or a transaction
        ' cover that case.
        Using cnDb As New SqlConnection(g_strConnectionString)
          cnDb.Open()

          Using cmdDb As New SqlCommand(cmdSql.ToString, cnDb)
            ' Sixty seconds, instead of the ADO.NET default of 30, before the command is abandoned
            ' with a timeout error.
            cmdDb.CommandTimeout = 60
            ' Every column is sent explicitly, including those with server defaults (newid(),
            ' getdate(), @@servername). Those defaults therefore never apply to rows inserted
            ' through this method.
            cmdDb.Parameters.Add("@SafeDropGuid", SqlDbType.UniqueIdentifier).Value = guidSafeDropGuid
            ' DateTime.MinValue lies outside the SQL datetime range, so an unset date fails at
            ' execution instead of being stored. The datetime type also rounds the time of day to
            ' steps of about 3 ms.
            cmdDb.Parameters.Add("@SafeDropDate", SqlDbType.DateTime).Value = dtSafeDropDate
            cmdDb.Parameters.Add("@SafeDropShiftID", SqlDbType.BigInt).Value = lngSafeDropShiftID
            ' The parameter size is taken from the value. A string longer than the column's 100
            ' characters is rejected by the server, not cut short here. A Nothing string leaves
            ' the parameter without a value and the command fails; storing NULL needs
            ' DBNull.Value.
            cmdDb.Parameters.Add("@SafeDropUser", SqlDbType.VarChar).Value = strSafeDropUser
            cmdDb.Parameters.Add("@SafeDropTerminal", SqlDbType.VarChar).Value = strSafeDropTerminal
            ' The Money column keeps four decimal places, which is enough for cash amounts.
            cmdDb.Parameters.Add("@SafeDropAmount", SqlDbType.Money).Value = decSafeDropAmount

            ' The GUID is the primary key, so inserting a GUID that already exists fails here with
            ' a key violation.
            cmdDb.ExecuteNonQuery()
          End Using

          ' Leaving the Using block would also close the connection; the explicit Close only makes
          ' the order visible.
          cnDb.Close()
        End Using

      Catch exThreadAbort As Threading.ThreadAbortException
        ' The abort is logged and rethrown unchanged, so it never ends up wrapped in an
        ' ApplicationException. This clause must stay ahead of the general Exception clause, which
        ' would otherwise catch the abort first.
        objPerformanceTracer.Exception(exThreadAbort)
        Throw

      Catch ex As Exception
        objPerformanceTracer.Exception(ex)
        ' Every other failure, including a SqlException from the server, is logged and rewrapped
        ' with the original as InnerException. Callers see one exception type and can still reach
        ' the server error through InnerException.
        Throw New ApplicationException("clsDbPosSafeDrop.Insert: Error inserting record to table ""PosSafeDrop"": " & ex.Message, ex)

      End Try

    End Using

  End Sub

  ''' <summary>
  ''' Add a row to the table "PosSafeDrop"
  ''' </summary>
  ''' <param name="drRow">A <see cref="clsDrPosSafeDrop"/> row instance with the data to insert</param>
  ''' <remarks></remarks>
  Friend Shared Sub InsertManualKeys( _
    ByVal drRow As clsDrPosSafeDrop _
  )
    ' Same statement as Insert above, but every value, the GUID included, comes from drRow.
    Using objPerformanceTracer As New TraceObject()

      Try

        Dim cmdSql As New System.Text.StringBuilder
        cmdSql.Append("INSERT INTO [PosSafeDrop] (")
        cmdSql.Append("[SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount]")
        cmdSql.Append(") VALUES (")
        cmdSql.Append("@SafeDropGuid, @SafeDropDate, @SafeDropShiftID, @SafeDropUser, @SafeDropTerminal, @SafeDropAmount")
        cmdSql.Append(")")

        Using cnDb As New SqlConnection(g_strConnectionString)
          cnDb.Open()

          Using cmdDb As New SqlCommand(cmdSql.ToString, cnDb)
            cmdDb.CommandTimeout = 60
            ' Values are read from the row through the column-name constants, so those constants
            ' must match the row's column names.
            cmdDb.Parameters.Add("@SafeDropGuid", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameSafeDropGuid)
            cmdDb.Parameters.Add("@SafeDropDate", SqlDbType.DateTime).Value = drRow(FieldNameSafeDropDate)
            cmdDb.Parameters.Add("@SafeDropShiftID", SqlDbType.BigInt).Value = drRow(FieldNameSafeDropShiftID)
            cmdDb.Parameters.Add("@SafeDropUser", SqlDbType.VarChar).Value = drRow(FieldNameSafeDropUser)
            cmdDb.Parameters.Add("@SafeDropTerminal", SqlDbType.VarChar).Value = drRow(FieldNameSafeDropTerminal)
            cmdDb.Parameters.Add("@SafeDropAmount", SqlDbType.Money).Value = drRow(FieldNameSafeDropAmount)

            cmdDb.ExecuteNonQuery()
          End Using

          cnDb.Close()
        End Using

      Catch exThreadAbort As Threading.ThreadAbortException
        objPerformanceTracer.Exception(exThreadAbort)
        Throw

      Catch ex As Exception
        objPerformanceTracer.Exception(ex)
        Throw New ApplicationException("clsDbPosSafeDrop.Insert: Error inserting record to table ""PosSafeDrop"": " & ex.Message, ex)

      End Try

    End Using

  End Sub

  ''' <summary>
  ''' Add a row to the table "PosSafeDrop"
  ''' </summary>
  ''' <param name="scConnection">An opened <see cref="SqlConnection"/> instance to use for the operation</param>
  ''' <param name="guidSafeDropGuid">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropGuid"/></param>
  ''' <param name="dtSafeDropDate">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropDate"/> (optional)</param>
  ''' <param name="lngSafeDropShiftID">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropShiftID"/> (optional)</param>
  ''' <param name="strSafeDropUser">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropUser"/> (optional)</param>
  ''' <param name="strSafeDropTerminal">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropTerminal"/> (optional)</param>
  ''' <param name="decSafeDropAmount">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropAmount"/> (optional)</param>
  ''' <remarks></remarks>
  Friend Shared Sub Insert( _
    ByVal scConnection As SqlConnection, _
    ByVal guidSafeDropGuid As Guid, _
    ByVal dtSafeDropDate As DateTime, _
    ByVal lngSafeDropShiftID As Long, _
    ByVal strSafeDropUser As String, _
    ByVal strSafeDropTerminal As String, _
    ByVal decSafeDropAmount As Decimal _
  )
    Using objPerformanceTracer As New TraceObject()

      Try

        Dim cmdSql As New System.Text.StringBuilder
        cmdSql.Append("INSERT INTO [PosSafeDrop] (")
        cmdSql.Append("[SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount]")
        cmdSql.Append(") VALUES (")
        cmdSql.Append("@SafeDropGuid, @SafeDropDate, @SafeDropShiftID, @SafeDropUser, @SafeDropTerminal, @SafeDropAmount")
        cmdSql.Append(")")

        ' The caller owns scConnection. It must already be open, and it is neither opened nor
        ' closed here. If the connection has a pending local transaction, ADO.NET refuses a
        ' command that lacks it, so the transaction overload must be used instead.
        Using cmdDb As New SqlCommand(cmdSql.ToString, scConnection)
          cmdDb.CommandTimeout = 60
          cmdDb.Parameters.Add("@SafeDropGuid", SqlDbType.UniqueIdentifier).Value = guidSafeDropGuid
          cmdDb.Parameters.Add("@SafeDropDate", SqlDbType.DateTime).Value = dtSafeDropDate
          cmdDb.Parameters.Add("@SafeDropShiftID", SqlDbType.BigInt).Value = lngSafeDropShiftID
          cmdDb.Parameters.Add("@SafeDropUser", SqlDbType.VarChar).Value = strSafeDropUser
          cmdDb.Parameters.Add("@SafeDropTerminal", SqlDbType.VarChar).Value = strSafeDropTerminal
          cmdDb.Parameters.Add("@SafeDropAmount", SqlDbType.Money).Value = decSafeDropAmount

          cmdDb.ExecuteNonQuery()
        End Using

      Catch exThreadAbort As Threading.ThreadAbortException
        objPerformanceTracer.Exception(exThreadAbort)
        Throw

      Catch ex As Exception
        objPerformanceTracer.Exception(ex)
        Throw New ApplicationException("clsDbPosSafeDrop.Insert: Error inserting record to table ""PosSafeDrop"": " & ex.Message, ex)

      End Try

    End Using

  End Sub

  ''' <summary>
  ''' Add a row to the table "PosSafeDrop"
  ''' </summary>
  ''' <param name="scConnection">An opened <see cref="SqlConnection"/> instance to use for the operation</param>
  ''' <param name="drRow">A <see cref="clsDrPosSafeDrop"/> row instance with the data to insert</param>
  ''' <remarks></remarks>
  Friend Shared Sub InsertManualKeys( _
    ByVal scConnection As SqlConnection, _
    ByVal drRow As clsDrPosSafeDrop _
  )
    Using objPerformanceTracer As New TraceObject()

      Try

        Dim cmdSql As New System.Text.StringBuilder
        cmdSql.Append("INSERT INTO [PosSafeDrop] (")
        cmdSql.Append("[SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount]")
        cmdSql.Append(") VALUES (")
        cmdSql.Append("@SafeDropGuid, @SafeDropDate, @SafeDropShiftID, @SafeDropUser, @SafeDropTerminal, @SafeDropAmount")
        cmdSql.Append(")")

        ' Same as InsertManualKeys above, but run on the caller's open connection.
        Using cmdDb As New SqlCommand(cmdSql.ToString, scConnection)
          cmdDb.CommandTimeout = 60
          cmdDb.Parameters.Add("@SafeDropGuid", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameSafeDropGuid)
          cmdDb.Parameters.Add("@SafeDropDate", SqlDbType.DateTime).Value = drRow(FieldNameSafeDropDate)
          cmdDb.Parameters.Add("@SafeDropShiftID", SqlDbType.BigInt).Value = drRow(FieldNameSafeDropShiftID)
          cmdDb.Parameters.Add("@SafeDropUser", SqlDbType.VarChar).Value = drRow(FieldNameSafeDropUser)
          cmdDb.Parameters.Add("@SafeDropTerminal", SqlDbType.VarChar).Value = drRow(FieldNameSafeDropTerminal)
          cmdDb.Parameters.Add("@SafeDropAmount", SqlDbType.Money).Value = drRow(FieldNameSafeDropAmount)

          cmdDb.ExecuteNonQuery()
        End Using

      Catch exThreadAbort As Threading.ThreadAbortException
        objPerformanceTracer.Exception(exThreadAbort)
        Throw

      Catch ex As Exception
        objPerformanceTracer.Exception(ex)
        Throw New ApplicationException("clsDbPosSafeDrop.Insert: Error inserting record to table ""PosSafeDrop"": " & ex.Message, ex)

      End Try

    End Using

  End Sub

  ''' <summary>
  ''' Add a row to the table "PosSafeDrop"
  ''' </summary>
  ''' <param name="scConnection">An opened <see cref="SqlConnection"/> instance to use for the operation</param>
  ''' <param name="stTransaction">An <see cref="SqlTransaction"/> instance to use for the operation</param>
  ''' <param name="guidSafeDropGuid">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropGuid"/></param>
  ''' <param name="dtSafeDropDate">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropDate"/> (optional)</param>
  ''' <param name="lngSafeDropShiftID">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropShiftID"/> (optional)</param>
  ''' <param name="strSafeDropUser">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropUser"/> (optional)</param>
  ''' <param name="strSafeDropTerminal">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropTerminal"/> (optional)</param>
  ''' <param name="decSafeDropAmount">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropAmount"/> (optional)</param>
  ''' <remarks></remarks>
  Friend Shared Sub Insert( _
    ByVal scConnection As SqlConnection, _
    ByVal stTransaction As SqlTransaction, _
    ByVal guidSafeDropGuid As Guid, _
    ByVal dtSafeDropDate As DateTime, _
    ByVal lngSafeDropShiftID As Long, _
    ByVal strSafeDropUser As String, _
    ByVal strSafeDropTerminal As String, _
    ByVal decSafeDropAmount As Decimal _
  )
    Using objPerformanceTracer As New TraceObject()

      Try

        Dim cmdSql As New System.Text.StringBuilder
        cmdSql.Append("INSERT INTO [PosSafeDrop] (")
        cmdSql.Append("[SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount]")
        cmdSql.Append(") VALUES (")
        cmdSql.Append("@SafeDropGuid, @SafeDropDate, @SafeDropShiftID, @SafeDropUser, @SafeDropTerminal, @SafeDropAmount")
        cmdSql.Append(")")

        ' stTransaction must belong to scConnection. Nothing is committed or rolled back here;
        ' after a failure the caller decides whether to roll back.
        Using cmdDb As New SqlCommand(cmdSql.ToString, scConnection, stTransaction)
          cmdDb.CommandTimeout = 60
          cmdDb.Parameters.Add("@SafeDropGuid", SqlDbType.UniqueIdentifier).Value = guidSafeDropGuid
          cmdDb.Parameters.Add("@SafeDropDate", SqlDbType.DateTime).Value = dtSafeDropDate
          cmdDb.Parameters.Add("@SafeDropShiftID", SqlDbType.BigInt).Value = lngSafeDropShiftID
          cmdDb.Parameters.Add("@SafeDropUser", SqlDbType.VarChar).Value = strSafeDropUser
          cmdDb.Parameters.Add("@SafeDropTerminal", SqlDbType.VarChar).Value = strSafeDropTerminal
          cmdDb.Parameters.Add("@SafeDropAmount", SqlDbType.Money).Value = decSafeDropAmount

          cmdDb.ExecuteNonQuery()
        End Using

      Catch exThreadAbort As Threading.ThreadAbortException
        objPerformanceTracer.Exception(exThreadAbort)
        Throw

      Catch ex As Exception
        objPerformanceTracer.Exception(ex)
        Throw New ApplicationException("clsDbPosSafeDrop.Insert: Error inserting record to table ""PosSafeDrop"": " & ex.Message, ex)

      End Try

    End Using

  End Sub

  ''' <summary>
  ''' Add a row to the table "PosSafeDrop"
  ''' </summary>
  ''' <param name="scConnection">An opened <see cref="SqlConnection"/> instance to use for the operation</param>
  ''' <param name="stTransaction">An <see cref="SqlTransaction"/> instance to use for the operation</param>
  ''' <param name="drRow">A <see cref="clsDrPosSafeDrop"/> row instance with the data to insert</param>
  ''' <remarks></remarks>
  Friend Shared Sub InsertManualKeys( _
    ByVal scConnection As SqlConnection, _
    ByVal stTransaction As SqlTransaction, _
    ByVal drRow As clsDrPosSafeDrop _
  )
    Using objPerformanceTracer As New TraceObject()

      Try

        Dim cmdSql As New System.Text.StringBuilder
        cmdSql.Append("INSERT INTO [PosSafeDrop] (")
        cmdSql.Append("[SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount]")
        cmdSql.Append(") VALUES (")
        cmdSql.Append("@SafeDropGuid, @SafeDropDate, @SafeDropShiftID, @SafeDropUser, @SafeDropTerminal, @SafeDropAmount")
        cmdSql.Append(")")

        ' The row values run inside the caller's transaction, so a later rollback removes this row
        ' again.
        Using cmdDb As New SqlCommand(cmdSql.ToString, scConnection, stTransaction)
          cmdDb.CommandTimeout = 60
          cmdDb.Parameters.Add("@SafeDropGuid", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameSafeDropGuid)
          cmdDb.Parameters.Add("@SafeDropDate", SqlDbType.DateTime).Value = drRow(FieldNameSafeDropDate)
          cmdDb.Parameters.Add("@SafeDropShiftID", SqlDbType.BigInt).Value = drRow(FieldNameSafeDropShiftID)
          cmdDb.Parameters.Add("@SafeDropUser", SqlDbType.VarChar).Value = drRow(FieldNameSafeDropUser)
          cmdDb.Parameters.Add("@SafeDropTerminal", SqlDbType.VarChar).Value = drRow(FieldNameSafeDropTerminal)
          cmdDb.Parameters.Add("@SafeDropAmount", SqlDbType.Money).Value = drRow(FieldNameSafeDropAmount)

          cmdDb.ExecuteNonQuery()
        End Using

      Catch exThreadAbort As Threading.ThreadAbortException
        objPerformanceTracer.Exception(exThreadAbort)
        Throw

      Catch ex As Exception
        objPerformanceTracer.Exception(ex)
        Throw New ApplicationException("clsDbPosSafeDrop.Insert: Error inserting record to table ""PosSafeDrop"": " & ex.Message, ex)

      End Try

    End Using

  End Sub

#End Region 'Insert 

#End Region ' INSERT 

#Region " UPDATE "

#Region " Update "

  ''' <summary>
  ''' Update a row in the table "PosSafeDrop"
  ''' </summary>
  ''' <param name="guidSafeDropGuid">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropGuid"/></param>
  ''' <param name="dtSafeDropDate">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropDate"/></param>
  ''' <param name="lngSafeDropShiftID">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropShiftID"/></param>
  ''' <param name="strSafeDropUser">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropUser"/></param>
  ''' <param name="strSafeDropTerminal">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropTerminal"/></param>
  ''' <param name="decSafeDropAmount">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropAmount"/></param>
  ''' <remarks>
  ''' Before using this function, you should determine if it needs modifications to handle null values.
  ''' </remarks>
  Friend Shared Sub Update( _
    ByVal guidSafeDropGuid As Guid, _
    ByVal dtSafeDropDate As DateTime, _
    ByVal lngSafeDropShiftID As Long, _
    ByVal strSafeDropUser As String, _
    ByVal strSafeDropTerminal As String, _
    ByVal decSafeDropAmount As Decimal _
  )
    ' Overwrites all five non-key columns of one row on a connection opened for this call only.
    Using objPerformanceTracer As New TraceObject()

      Try

        Dim cmdSql As New System.Text.StringBuilder
        cmdSql.Append("UPDATE [PosSafeDrop] SET ")
        cmdSql.Append("[SafeDropDate] = @SafeDropDate, [SafeDropShiftID] = @SafeDropShiftID, [SafeDropUser] = @SafeDropUser, ")
        cmdSql.Append("[SafeDropTerminal] = @SafeDropTerminal, [SafeDropAmount] = @SafeDropAmount ")
        ' The key only selects the row. It is not in the SET list, so these overloads never change
        ' SafeDropGuid.
        cmdSql.Append("WHERE [SafeDropGuid] = @SafeDropGuid")

        Using cnDb As New SqlConnection(g_strConnectionString)
          cnDb.Open()

          Using cmdDb As New SqlCommand(cmdSql.ToString, cnDb)
            cmdDb.CommandTimeout = 60
            cmdDb.Parameters.Add("@SafeDropGuid", SqlDbType.UniqueIdentifier).Value = guidSafeDropGuid
            cmdDb.Parameters.Add("@SafeDropDate", SqlDbType.DateTime).Value = dtSafeDropDate
            cmdDb.Parameters.Add("@SafeDropShiftID", SqlDbType.BigInt).Value = lngSafeDropShiftID
            cmdDb.Parameters.Add("@SafeDropUser", SqlDbType.VarChar).Value = strSafeDropUser
            cmdDb.Parameters.Add("@SafeDropTerminal", SqlDbType.VarChar).Value = strSafeDropTerminal
            cmdDb.Parameters.Add("@SafeDropAmount", SqlDbType.Money).Value = decSafeDropAmount

            ' The affected row count is discarded. A GUID with no matching row completes without
            ' error and changes nothing.
            cmdDb.ExecuteNonQuery()
          End Using

          cnDb.Close()
        End Using

      Catch exThreadAbort As Threading.ThreadAbortException
        objPerformanceTracer.Exception(exThreadAbort)
        Throw

      Catch ex As Exception
        objPerformanceTracer.Exception(ex)
        Throw New ApplicationException("clsDbPosSafeDrop.Update: Error updating record in table ""PosSafeDrop"": " & ex.Message, ex)

      End Try

    End Using

  End Sub

  ''' <summary>
  ''' Update a row in the table "PosSafeDrop"
  ''' </summary>
  ''' <param name="drRow">A <see cref="clsDrPosSafeDrop"/> row instance with the data to update</param>
  ''' <remarks></remarks>
  Friend Shared Sub Update( _
    ByVal drRow As clsDrPosSafeDrop _
  )
    ' Same statement as Update above, with every value, the key included, read from drRow.
    Using objPerformanceTracer As New TraceObject()

      Try

        Dim cmdSql As New System.Text.StringBuilder
        cmdSql.Append("UPDATE [PosSafeDrop] SET ")
        cmdSql.Append("[SafeDropDate] = @SafeDropDate, [SafeDropShiftID] = @SafeDropShiftID, [SafeDropUser] = @SafeDropUser, ")
        cmdSql.Append("[SafeDropTerminal] = @SafeDropTerminal, [SafeDropAmount] = @SafeDropAmount ")
        cmdSql.Append("WHERE [SafeDropGuid] = @SafeDropGuid")

        Using cnDb As New SqlConnection(g_strConnectionString)
          cnDb.Open()

          Using cmdDb As New SqlCommand(cmdSql.ToString, cnDb)
            cmdDb.CommandTimeout = 60
            cmdDb.Parameters.Add("@SafeDropGuid", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameSafeDropGuid)
            cmdDb.Parameters.Add("@SafeDropDate", SqlDbType.DateTime).Value = drRow(FieldNameSafeDropDate)
            cmdDb.Parameters.Add("@SafeDropShiftID", SqlDbType.BigInt).Value = drRow(FieldNameSafeDropShiftID)
            cmdDb.Parameters.Add("@SafeDropUser", SqlDbType.VarChar).Value = drRow(FieldNameSafeDropUser)
            cmdDb.Parameters.Add("@SafeDropTerminal", SqlDbType.VarChar).Value = drRow(FieldNameSafeDropTerminal)
            cmdDb.Parameters.Add("@SafeDropAmount", SqlDbType.Money).Value = drRow(FieldNameSafeDropAmount)

            cmdDb.ExecuteNonQuery()
          End Using

          cnDb.Close()
        End Using

      Catch exThreadAbort As Threading.ThreadAbortException
        objPerformanceTracer.Exception(exThreadAbort)
        Throw

      Catch ex As Exception
        objPerformanceTracer.Exception(ex)
        Throw New ApplicationException("clsDbPosSafeDrop.Update: Error updating record in table ""PosSafeDrop"": " & ex.Message, ex)

      End Try

    End Using

  End Sub

  ''' <summary>
  ''' Update one or more columns
  ''' </summary>
  ''' <param name="guidSafeDropGuid">The GUID value of the record to update</param>
  ''' <param name="aspParams">Pairs of parameter names / parameter values. Each parameter name should start with an "@".</param>
  ''' <remarks>
  ''' Before using this function, you should determine if it needs modifications to handle null values.
  ''' </remarks>
  Friend Shared Sub Update( _
    ByVal guidSafeDropGuid As Guid, _
    ByVal ParamArray aspParams() As SqlParameter _
  )
    ' Changes only the columns named by aspParams in the row whose key matches; every other column
    ' keeps its stored value.
    Using objPerformanceTracer As New TraceObject()

      Dim _
        strSql As String, _
        lstParts As New List(Of String)

      Try

        For Each param As SqlParameter In aspParams
          ' The "@" is trimmed off to form the column name, so it must be present for the SET text
          ' and the parameter to line up.
          If Not param.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
          End If
          ' Only letters, digits and underscores may follow the "@", because the name without its
          ' "@" is pasted straight into the SQL text as a bracketed column name. A name such as
          ' "@Amount]" is rejected here, before any SQL is built.
          If Not param.ParameterName.Skip(1).All(Function(c) Char.IsLetterOrDigit(c) OrElse c = "_"c) Then
            Throw New ApplicationException("Parameter name contains invalid characters. Parameter: " & param.ParameterName)
          End If
          ' Each parameter name doubles as the column name, so "@SafeDropAmount" yields
          ' "[SafeDropAmount] = @SafeDropAmount". A parameter must therefore be named after an
          ' existing column of PosSafeDrop, or the server rejects the statement.
          lstParts.Add("[" & param.ParameterName.TrimStart("@"c) & "] = " & param.ParameterName)
        Next param

        ' At least one parameter is required. With none, the SET list is empty, the statement
        ' fails on the server, and the caller gets the ApplicationException below.
        strSql = "UPDATE [PosSafeDrop] SET " _
               & String.Join(", ", lstParts.ToArray) _
               & " WHERE [SafeDropGuid] = @SafeDropGuid"

        Using cnDb As New SqlConnection(g_strConnectionString)
          cnDb.Open()

          Using cmdDb As New SqlCommand(strSql, cnDb)
            cmdDb.CommandTimeout = 60
            ' The key parameter is always added here; aspParams carries only the SET values.
            cmdDb.Parameters.Add("@SafeDropGuid", SqlDbType.UniqueIdentifier).Value = guidSafeDropGuid
            ' The passed SqlParameter objects join this command's collection. ADO.NET lets a
            ' parameter belong to only one collection, so the same instances cannot be added to
            ' another command afterwards.
            cmdDb.Parameters.AddRange(aspParams)

            cmdDb.ExecuteNonQuery()
          End Using

          cnDb.Close()
        End Using

      Catch exThreadAbort As Threading.ThreadAbortException
        objPerformanceTracer.Exception(exThreadAbort)
        Throw

      Catch ex As Exception
        objPerformanceTracer.Exception(ex)
        Throw New ApplicationException("clsDbPosSafeDrop.Update: Error updating record in table ""PosSafeDrop"": " & ex.Message, ex)

      End Try

    End Using

  End Sub

  ''' <summary>
  ''' Update a row in the table "PosSafeDrop"
  ''' </summary>
  ''' <param name="scConnection">An opened <see cref="SqlConnection"/> instance to use for the operation</param>
  ''' <param name="guidSafeDropGuid">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropGuid"/></param>
  ''' <param name="dtSafeDropDate">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropDate"/></param>
  ''' <param name="lngSafeDropShiftID">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropShiftID"/></param>
  ''' <param name="strSafeDropUser">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropUser"/></param>
  ''' <param name="strSafeDropTerminal">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropTerminal"/></param>
  ''' <param name="decSafeDropAmount">Use the same value as in <see cref="clsDrPosSafeDrop.SafeDropAmount"/></param>
  ''' <remarks></remarks>
  Friend Shared Sub Update( _
    ByVal scConnection As SqlConnection, _
    ByVal guidSafeDropGuid As Guid, _
    ByVal dtSafeDropDate As DateTime, _
    ByVal lngSafeDropShiftID As Long, _
    ByVal strSafeDropUser As String, _
    ByVal strSafeDropTerminal As String, _
    ByVal decSafeDropAmount As Decimal _
  )
    Using objPerformanceTracer As New TraceObject()

      Try

        Dim cmdSql As New System.Text.StringBuilder
        cmdSql.Append("UPDATE [PosSafeDrop] SET ")
        cmdSql.Append("[SafeDropDate] = @SafeDropDate, [SafeDropShiftID] = @SafeDropShiftID, [SafeDropUser] = @SafeDropUser, ")
        cmdSql.Append("[SafeDropTerminal] = @SafeDropTerminal, [SafeDropAmount] = @SafeDropAmount ")
        cmdSql.Append("WHERE [SafeDropGuid] = @SafeDropGuid")

        ' Runs on the caller's already open connection, which stays open afterwards; a pending
        ' transaction on it requires a command that carries that transaction.
        Using cmdDb As New SqlCommand(cmdSql.ToString, scConnection)
          cmdDb.CommandTimeout = 60
          cmdDb.Parameters.Add("@SafeDropGuid", SqlDbType.UniqueIdentifier).Value = guidSafeDropGuid
          cmdDb.Parameters.Add("@SafeDropDate", SqlDbType.DateTime).Value = dtSafeDropDate
          cmdDb.Parameters.Add("@SafeDropShiftID", SqlDbType.BigInt).Value = lngSafeDropShiftID
          cmdDb.Parameters.Add("@SafeDropUser", SqlDbType.VarChar).Value = strSafeDropUser
          cmdDb.Parameters.Add("@SafeDropTerminal", SqlDbType.VarChar).Value = strSafeDropTerminal
          cmdDb.Parameters.Add("@SafeDropAmount", SqlDbType.Money).Value = decSafeDropAmount

          cmdDb.ExecuteNonQuery()
        End Using

      Catch exThreadAbort As Threading.ThreadAbortException
        objPerformanceTracer.Exception(exThreadAbort)
        Throw

      Catch ex As Exception
        objPerformanceTracer.Exception(ex)
        Throw New ApplicationException("clsDbPosSafeDrop.Update: Error updating record in table ""PosSafeDrop"": " & ex.Message, ex)

      End Try

    End Using

  End Sub

  ''' <summary>
  ''' Update a row in the table "PosSafeDrop"
  ''' </summary>
  ''' <param name="scConnection">An opened <see cref="SqlConnection"/> instance to use for the operation</param>
  ''' <param name="drRow">A <see cref="clsDrPosSafeDrop"/> row instance with the data to update</param>
  ''' <remarks></remarks>
  Friend Shared Sub Update( _
    ByVal scConnection As SqlConnection, _
    ByVal drRow As clsDrPosSafeDrop _
  )
    Using objPerformanceTracer As New TraceObject()

      Try

        Dim cmdSql As New System.Text.StringBuilder
        cmdSql.Append("UPDATE [PosSafeDrop] SET ")
        cmdSql.Append("[SafeDropDate] = @SafeDropDate, [SafeDropShiftID] = @SafeDropShiftID, [SafeDropUser] = @SafeDropUser, ")
        cmdSql.Append("[SafeDropTerminal] = @SafeDropTerminal, [SafeDropAmount] = @SafeDropAmount ")
        cmdSql.Append("WHERE [SafeDropGuid] = @SafeDropGuid")

        ' Same as the row-based Update above, but on the caller's open connection, which is
        ' neither opened nor closed here.
        Using cmdDb As New SqlCommand(cmdSql.ToString, scConnection)
          cmdDb.CommandTimeout = 60
          cmdDb.Parameters.Add("@SafeDropGuid", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameSafeDropGuid)
          cmdDb.Parameters.Add("@SafeDropDate", SqlDbType.DateTime).Value = drRow(FieldNameSafeDropDate)
          cmdDb.Parameters.Add("@SafeDropShiftID", SqlDbType.BigInt).Value = drRow(FieldNameSafeDropShiftID)
          cmdDb.Parameters.Add("@SafeDropUser", SqlDbType.VarChar).Value = drRow(FieldNameSafeDropUser)
          cmdDb.Parameters.Add("@SafeDropTerminal", SqlDbType.VarChar).Value = drRow(FieldNameSafeDropTerminal)
          cmdDb.Parameters.Add("@SafeDropAmount", SqlDbType.Money).Value = drRow(FieldNameSafeDropAmount)

          cmdDb.ExecuteNonQuery()
        End Using

      Catch exThreadAbort As Threading.ThreadAbortException
        objPerformanceTracer.Exception(exThreadAbort)
        Throw

      Catch ex As Exception
        objPerformanceTracer.Exception(ex)
        Throw New ApplicationException("clsDbPosSafeDrop.Update: Error updating record in table ""PosSafeDrop"": " & ex.Message, ex)

      End Try

    End Using

  End Sub

#End Region ' Update 

#End Region ' UPDATE 

End Class
