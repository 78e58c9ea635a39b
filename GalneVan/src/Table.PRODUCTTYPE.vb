' Inserts records into the PRODUCTTYPE table through ADO.NET, with overloads that vary in two
' ways: whether the database generates the key or the caller supplies it (as an argument or inside
' a row object), and whether the method opens its own connection, uses a caller's open connection,
' or uses a caller's connection plus transaction. Value-based overloads map Nothing in the two
' nullable fields to DBNull, while row-based ones pass the row's field values straight through.
' Generated-key variants run SELECT @@Identity on the same connection right after the INSERT, then
' either return the key or write it back into the row. Failures are passed to TraceObject and
' rethrown wrapped in an ApplicationException, except thread aborts, which pass through with their
' own type.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPRODUCTTYPE

#Region " Insert Methods "

  ' ------------------------------------------------------------------------
  ' 
  ' Insert the given values to the table "PRODUCTTYPE", using an open connection, 
  '   generating and returning the Integer key
  ' 
  ' ------------------------------------------------------------------------
  Friend Shared Function Insert(ByVal strfldProductTypeDescription As String, ByVal blnfldProductTypeActive As Boolean, ByVal intfldProductTypeOrder As Integer?, ByVal blnfldProductTypeIsSubOp As Boolean?) As Integer

    ' Opens its own connection from g_strConnectionString so the INSERT and the identity read
    ' share one session. The TraceObject is disposed when the method leaves by any path, including
    ' a rethrow.
    Using objPerformanceTrace As New TraceObject

      Try
        ' The ID column is left out so the database assigns it. The four values travel as
        ' parameters rather than concatenated text, so quotes in the description cannot change the
        ' statement.
        Dim strSQL As String = "INSERT INTO [PRODUCTTYPE] ([fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp]) VALUES (@fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp)"

        ' The connection is scoped to this call, so nothing outside can slip another statement
        ' between the INSERT and the identity read.
        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using cmdCommand As New SqlCommand(strSQL, scConnection)
            ' Five seconds per command. A slower statement raises a SqlException, which the
            ' general handler below wraps.
            cmdCommand.CommandTimeout = 5
            ' No size is given for VarChar, so the provider takes it from the value's length. A
            ' Nothing description is not converted to DBNull, so the parameter counts as not
            ' supplied and the command fails, surfacing as the wrapped ApplicationException.
            cmdCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = CType(strfldProductTypeDescription, String)

            cmdCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = CType(blnfldProductTypeActive, Boolean)

            ' A Nullable with no value becomes DBNull so the column stores NULL. For example,
            ' Insert("Widget", True, Nothing, False) sends NULL for the order and bit 0 for
            ' IsSubOp.
            If intfldProductTypeOrder Is Nothing Then
              cmdCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = DBNull.Value
            Else
              ' Reached only when the Nullable has a value, so CType unwraps it without throwing.
              cmdCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = CType(intfldProductTypeOrder, Integer)
            End If

            ' Same NULL mapping for the sub-op flag: Nothing gives NULL, while True or False give
            ' bit 1 or 0.
            If blnfldProductTypeIsSubOp Is Nothing Then
              cmdCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = DBNull.Value
            Else
              cmdCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = CType(blnfldProductTypeIsSubOp, Boolean)
            End If

            ' The affected-row count is ignored; a failed insert shows up as an exception instead.
            cmdCommand.ExecuteNonQuery()
          End Using

          Dim intProductTypeID As Integer

          ' @@Identity reads the last identity value produced in this session, so it must run on
          ' the same still-open connection after the INSERT. On a fresh connection it would not
          ' see this row's key.
          Using cmdCommand As New SqlCommand("SELECT @@Identity", scConnection)
            cmdCommand.CommandTimeout = 5

            ' SQL Server returns the identity as numeric, which arrives as a Decimal; CType
            ' narrows it to Integer, so 42D becomes 42. If no identity was produced the result is
            ' DBNull and the cast throws, which the general handler wraps.
            intProductTypeID = CType(cmdCommand.ExecuteScalar(), Integer)
          End Using

          ' Close runs only on the success path; the Using block still disposes the connection
          ' when an exception leaves early.
          scConnection.Close()

          Return intProductTypeID
        End Using

      Catch err As System.Threading.ThreadAbortException
        ' Thread aborts get their own handler, so they are traced and rethrown with their original
        ' type and stack instead of being wrapped by the handler below.
        objPerformanceTrace.Exception(err)

        Throw

      Catch err As Exception
        objPerformanceTrace.Exception(err)

        ' The original exception is kept as InnerException and its message is appended, so callers
        ' catching ApplicationException can still reach the SqlException details.
        Throw New ApplicationException("clsDbPRODUCTTYPE.Insert: Error inserting record to table ""PRODUCTTYPE"": " & err.Message, err)

      End Try
    End Using

  End Function

  ' ------------------------------------------------------------------------
  ' 
  ' Insert the given values to the table "PRODUCTTYPE", 
  '   using the given Integer key
  ' 
  ' ------------------------------------------------------------------------
  Friend Shared Sub Insert(ByVal intfldProductTypeID As Integer, ByVal strfldProductTypeDescription As String, ByVal blnfldProductTypeActive As Boolean, ByVal intfldProductTypeOrder As System.Nullable(Of Integer), ByVal blnfldProductTypeIsSubOp As System.Nullable(Of Boolean))

    ' Same flow as the generated-key Insert, but the caller supplies the ID, so no identity read
    ' follows and nothing is returned.
    Using objPerformanceTrace As New TraceObject

      Try
        ' fldProductTypeID is listed explicitly. If that column is an identity column, SQL Server
        ' rejects explicit values unless IDENTITY_INSERT is ON for the table, and that error is
        ' wrapped below.
        Dim strSQL As String = "INSERT INTO [PRODUCTTYPE] ([fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp]) VALUES (@fldProductTypeID, @fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp)"

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using cmdCommand As New SqlCommand(strSQL, scConnection)
            cmdCommand.CommandTimeout = 5
            ' The key is sent as an INT exactly as given, so a duplicate ID fails on any unique
            ' constraint the table has, and that failure is wrapped below.
            cmdCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = CType(intfldProductTypeID, Integer)

            cmdCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = CType(strfldProductTypeDescription, String)

            cmdCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = CType(blnfldProductTypeActive, Boolean)

            If intfldProductTypeOrder Is Nothing Then
              cmdCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = DBNull.Value
            Else
              cmdCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = CType(intfldProductTypeOrder, Integer)
            End If

            If blnfldProductTypeIsSubOp Is Nothing Then
              cmdCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = DBNull.Value
            Else
              cmdCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = CType(blnfldProductTypeIsSubOp, Boolean)
            End If

            ' With no identity read needed, the connection can be closed right after this single
            ' statement.
            cmdCommand.ExecuteNonQuery()
          End Using

          scConnection.Close()

        End Using

      Catch err As System.Threading.ThreadAbortException
        objPerformanceTrace.Exception(err)

        Throw

      Catch err As Exception
        objPerformanceTrace.Exception(err)

        Throw New ApplicationException("clsDbPRODUCTTYPE.Insert: Error inserting record to table ""PRODUCTTYPE"": " & err.Message, err)

      End Try
    End Using

  End Sub

  ' ------------------------------------------------------------------------
  ' 
  ' Insert the given row to the table "PRODUCTTYPE", using an open connection, 
  '   generating and populating the Integer key in the DataRow
  ' 
  ' ------------------------------------------------------------------------
  Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE)

    ' Row-based counterpart of the generated-key Insert: values are taken from the row object by
    ' field name, and the new key is written back into that same row instead of being returned.
    Using objPerformanceTrace As New TraceObject

      Try
        Dim strSQL As String = "INSERT INTO [PRODUCTTYPE] ([fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp]) VALUES (@fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp)"

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using cmdCommand As New SqlCommand(strSQL, scConnection)
            cmdCommand.CommandTimeout = 5
            ' Row values are passed as they are, with no Nothing-to-DBNull mapping. A row field
            ' that already holds DBNull is sent as NULL.
            cmdCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductTypeDescription)

            cmdCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeActive)

            cmdCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeOrder)

            cmdCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeIsSubOp)

            ' The identity read below depends on this statement having succeeded on the same open
            ' connection.
            cmdCommand.ExecuteNonQuery()
          End Using

          Using cmdCommand As New SqlCommand("SELECT @@Identity", scConnection)
            cmdCommand.CommandTimeout = 5

            ' The scalar is stored as returned, without the Integer cast used by Insert. The row
            ' therefore receives the Decimal that @@Identity yields, or DBNull if no identity was
            ' produced.
            drRow(FieldNamefldProductTypeID) = cmdCommand.ExecuteScalar()
          End Using

          scConnection.Close()

        End Using

      Catch err As System.Threading.ThreadAbortException
        objPerformanceTrace.Exception(err)

        Throw

      Catch err As Exception
        objPerformanceTrace.Exception(err)

        ' The message names InsertAutoKeys so the wrapped error points to the row-based path.
        Throw New ApplicationException("clsDbPRODUCTTYPE.InsertAutoKeys: Error inserting record to table ""PRODUCTTYPE"": " & err.Message, err)

      End Try
    End Using
  End Sub

  ' ------------------------------------------------------------------------
  ' 
  ' Insert the given row to the table "PRODUCTTYPE", 
  '   using an Integer key from the given row
  ' 
  ' ------------------------------------------------------------------------
  Friend Shared Sub InsertManualKeys(ByVal drRow As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE)
    ' Row-based counterpart of the keyed Insert: the ID is read from the row along with the other
    ' fields, so the caller must set it before calling.
    Using objPerformanceTrace As New TraceObject

      Try
        Dim strSQL As String = "INSERT INTO [PRODUCTTYPE] ([fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp]) VALUES (@fldProductTypeID, @fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp)"

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using cmdCommand As New SqlCommand(strSQL, scConnection)
            cmdCommand.CommandTimeout = 5
            ' The row's ID value goes out unchanged; a DBNull here would send NULL for the key
            ' column.
            cmdCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeID)

            cmdCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductTypeDescription)

            cmdCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeActive)

            cmdCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeOrder)

            cmdCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeIsSubOp)

            cmdCommand.ExecuteNonQuery()
          End Using

          ' No identity read follows, so the connection is closed right after the single INSERT.
          scConnection.Close()

        End Using

      Catch err As System.Threading.ThreadAbortException
        objPerformanceTrace.Exception(err)

        Throw

      Catch err As Exception
        objPerformanceTrace.Exception(err)

        Throw New ApplicationException("clsDbPRODUCTTYPE.Insert: Error inserting record to table ""PRODUCTTYPE"": " & err.Message, err)

      End Try
    End Using

  End Sub

  ' ------------------------------------------------------------------------
  ' 
  ' Insert the given values to the table "PRODUCTTYPE", using SUPPLIED open connection,
  '   generating and returning the Integer key
  ' 
  ' ------------------------------------------------------------------------
  Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal strfldProductTypeDescription As String, ByVal blnfldProductTypeActive As Boolean, ByVal intfldProductTypeOrder As Integer?, ByVal blnfldProductTypeIsSubOp As Boolean?) As Integer

    ' Uses the caller's connection, which must already be open. It is neither opened nor closed
    ' here, so the caller controls its lifetime and can run several inserts on it.
    Using objPerformanceTrace As New TraceObject

      Try
        Dim strSQL As String = "INSERT INTO [PRODUCTTYPE] ([fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp]) VALUES (@fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp)"

        ' No transaction is passed. If the caller's connection has a pending local transaction,
        ' SqlCommand refuses to execute; the transaction overloads further down cover that case.
        Using cmdCommand As New SqlCommand(strSQL, scConnection)
          cmdCommand.CommandTimeout = 5
          cmdCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = CType(strfldProductTypeDescription, String)

          cmdCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = CType(blnfldProductTypeActive, Boolean)

          If intfldProductTypeOrder Is Nothing Then
            cmdCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = DBNull.Value
          Else
            cmdCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = CType(intfldProductTypeOrder, Integer)
          End If

          If blnfldProductTypeIsSubOp Is Nothing Then
            cmdCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = DBNull.Value
          Else
            cmdCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = CType(blnfldProductTypeIsSubOp, Boolean)
          End If

          cmdCommand.ExecuteNonQuery()
        End Using

        Dim intProductTypeID As Integer

        ' Relies on scConnection being the session that ran the INSERT just above, so the value
        ' read is this row's key.
        Using cmdCommand As New SqlCommand("SELECT @@Identity", scConnection)
          cmdCommand.CommandTimeout = 5

          intProductTypeID = CType(cmdCommand.ExecuteScalar(), Integer)
        End Using

        ' Returning from inside Try still disposes the TraceObject through the outer Using.
        Return intProductTypeID

      Catch err As System.Threading.ThreadAbortException
        objPerformanceTrace.Exception(err)

        Throw

      Catch err As Exception
        objPerformanceTrace.Exception(err)

        Throw New ApplicationException("clsDbPRODUCTTYPE.Insert: Error inserting record to table ""PRODUCTTYPE"": " & err.Message, err)

      End Try
    End Using

  End Function

  ' ------------------------------------------------------------------------
  ' 
  ' Insert the given values to the table "PRODUCTTYPE", using SUPPLIED open connection,
  '   using the given Integer key
  ' 
  ' ------------------------------------------------------------------------
  Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal intfldProductTypeID As Integer, ByVal strfldProductTypeDescription As String, ByVal blnfldProductTypeActive As Boolean, ByVal intfldProductTypeOrder As System.Nullable(Of Integer), ByVal blnfldProductTypeIsSubOp As System.Nullable(Of Boolean))

    ' Keyed insert on a caller-owned open connection; the connection stays open afterwards.
    Using objPerformanceTrace As New TraceObject

      Try
        Dim strSQL As String = "INSERT INTO [PRODUCTTYPE] ([fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp]) VALUES (@fldProductTypeID, @fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp)"

        Using cmdCommand As New SqlCommand(strSQL, scConnection)
          cmdCommand.CommandTimeout = 5
          cmdCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = CType(intfldProductTypeID, Integer)

          cmdCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = CType(strfldProductTypeDescription, String)

          cmdCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = CType(blnfldProductTypeActive, Boolean)

          If intfldProductTypeOrder Is Nothing Then
            cmdCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = DBNull.Value
          Else
            cmdCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = CType(intfldProductTypeOrder, Integer)
          End If

          If blnfldProductTypeIsSubOp Is Nothing Then
            cmdCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = DBNull.Value
          Else
            cmdCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = CType(blnfldProductTypeIsSubOp, Boolean)
          End If

          ' Errors propagate to the handlers below without closing the caller's connection.
          cmdCommand.ExecuteNonQuery()
        End Using

      Catch err As System.Threading.ThreadAbortException
        objPerformanceTrace.Exception(err)

        Throw

      Catch err As Exception
        objPerformanceTrace.Exception(err)

        Throw New ApplicationException("clsDbPRODUCTTYPE.Insert: Error inserting record to table ""PRODUCTTYPE"": " & err.Message, err)

      End Try
    End Using

  End Sub

  ' ------------------------------------------------------------------------
  ' 
  ' Insert the given row to the table "PRODUCTTYPE", using SUPPLIED open connection,
  '   generating and populating the Integer key in the DataRow
  ' 
  ' ------------------------------------------------------------------------
  Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE)

    ' Same as the own-connection InsertAutoKeys, except that the caller's open connection is used
    ' and left open.
    Using objPerformanceTrace As New TraceObject

      Try
        Dim strSQL As String = "INSERT INTO [PRODUCTTYPE] ([fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp]) VALUES (@fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp)"

        Using cmdCommand As New SqlCommand(strSQL, scConnection)
          cmdCommand.CommandTimeout = 5
          ' Each field is read from the row by its field-name constant; the row's values are sent
          ' as they are, including DBNull.
          cmdCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductTypeDescription)

          cmdCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeActive)

          cmdCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeOrder)

          cmdCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeIsSubOp)

          cmdCommand.ExecuteNonQuery()
        End Using

        Using cmdCommand As New SqlCommand("SELECT @@Identity", scConnection)
          cmdCommand.CommandTimeout = 5

          ' The key is written into the caller's row object, so the caller sees it after the call
          ' returns.
          drRow(FieldNamefldProductTypeID) = cmdCommand.ExecuteScalar()
        End Using


      Catch err As System.Threading.ThreadAbortException
        objPerformanceTrace.Exception(err)

        Throw

      Catch err As Exception
        objPerformanceTrace.Exception(err)

        Throw New ApplicationException("clsDbPRODUCTTYPE.InsertAutoKeys: Error inserting record to table ""PRODUCTTYPE"": " & err.Message, err)

      End Try
    End Using
  End Sub

  ' ------------------------------------------------------------------------
  ' 
  ' Insert the given row to the table "PRODUCTTYPE", using SUPPLIED open connection,
  '   using an Integer key from the given row
  ' 
  ' ------------------------------------------------------------------------
  Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE)
    ' Keyed row insert on the caller's open connection; the row's ID must already be set.
    Using objPerformanceTrace As New TraceObject

      Try
        Dim strSQL As String = "INSERT INTO [PRODUCTTYPE] ([fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp]) VALUES (@fldProductTypeID, @fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp)"

        Using cmdCommand As New SqlCommand(strSQL, scConnection)
          cmdCommand.CommandTimeout = 5
          ' Whatever the row holds for the ID is sent as INT with no conversion here.
          cmdCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeID)

          cmdCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductTypeDescription)

          cmdCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeActive)

          cmdCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeOrder)

          cmdCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeIsSubOp)

          cmdCommand.ExecuteNonQuery()
        End Using

      Catch err As System.Threading.ThreadAbortException
        objPerformanceTrace.Exception(err)

        Throw

      Catch err As Exception
        objPerformanceTrace.Exception(err)

        Throw New ApplicationException("clsDbPRODUCTTYPE.Insert: Error inserting record to table ""PRODUCTTYPE"": " & err.Message, err)

      End Try
    End Using

  End Sub

  ' ------------------------------------------------------------------------
  ' 
  ' Insert the given values to the table "PRODUCTTYPE", using SUPPLIED open connection/transaction,
  '   generating and returning the Integer key
  ' 
  ' ------------------------------------------------------------------------
  Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldProductTypeDescription As String, ByVal blnfldProductTypeActive As Boolean, ByVal intfldProductTypeOrder As Integer?, ByVal blnfldProductTypeIsSubOp As Boolean?) As Integer

    ' Both commands are bound to the caller's transaction. When a connection has a pending local
    ' transaction, SqlCommand will not execute unless its Transaction is set, so each command here
    ' passes stTransaction.
    Using objPerformanceTrace As New TraceObject

      Try
        Dim strSQL As String = "INSERT INTO [PRODUCTTYPE] ([fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp]) VALUES (@fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp)"

        Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdCommand.CommandTimeout = 5
          cmdCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = CType(strfldProductTypeDescription, String)

          cmdCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = CType(blnfldProductTypeActive, Boolean)

          ' Nothing for the order is stored as NULL, as in the other value-based overloads.
          If intfldProductTypeOrder Is Nothing Then
            cmdCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = DBNull.Value
          Else
            cmdCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = CType(intfldProductTypeOrder, Integer)
          End If

          If blnfldProductTypeIsSubOp Is Nothing Then
            cmdCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = DBNull.Value
          Else
            cmdCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = CType(blnfldProductTypeIsSubOp, Boolean)
          End If

          ' The row is written inside the transaction and stays uncommitted until the caller
          ' commits.
          cmdCommand.ExecuteNonQuery()
        End Using

        Dim intProductTypeID As Integer

        ' The identity read joins the same transaction for the same reason. A later rollback by
        ' the caller discards the row, and the returned key then points at no stored row.
        Using cmdCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
          cmdCommand.CommandTimeout = 5

          intProductTypeID = CType(cmdCommand.ExecuteScalar(), Integer)
        End Using

        ' Nothing is committed or rolled back here; the transaction's outcome is left to the
        ' caller.
        Return intProductTypeID

      Catch err As System.Threading.ThreadAbortException
        objPerformanceTrace.Exception(err)

        Throw

      Catch err As Exception
        objPerformanceTrace.Exception(err)

        ' The transaction is not rolled back on failure; the wrapped exception reaches the caller,
        ' who still owns stTransaction.
        Throw New ApplicationException("clsDbPRODUCTTYPE.Insert: Error inserting record to table ""PRODUCTTYPE"": " & err.Message, err)

      End Try
    End Using

  End Function

  ' ------------------------------------------------------------------------
  ' 
  ' Insert the given values to the table "PRODUCTTYPE", using SUPPLIED open connection/transaction,
  '   using the given Integer key
  ' 
  ' ------------------------------------------------------------------------
  Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intfldProductTypeID As Integer, ByVal strfldProductTypeDescription As String, ByVal blnfldProductTypeActive As Boolean, ByVal intfldProductTypeOrder As System.Nullable(Of Integer), ByVal blnfldProductTypeIsSubOp As System.Nullable(Of Boolean))

    ' Keyed insert inside the caller's transaction, on the caller's open connection. Commit or
    ' rollback is the caller's responsibility.
    Using objPerformanceTrace As New TraceObject

      Try
        Dim strSQL As String = "INSERT INTO [PRODUCTTYPE] ([fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp]) VALUES (@fldProductTypeID, @fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp)"

        ' The transaction must belong to scConnection; SqlCommand rejects a transaction from
        ' another connection when it executes.
        Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdCommand.CommandTimeout = 5
          cmdCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = CType(intfldProductTypeID, Integer)

          cmdCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = CType(strfldProductTypeDescription, String)

          cmdCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = CType(blnfldProductTypeActive, Boolean)

          If intfldProductTypeOrder Is Nothing Then
            cmdCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = DBNull.Value
          Else
            cmdCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = CType(intfldProductTypeOrder, Integer)
          End If

          If blnfldProductTypeIsSubOp Is Nothing Then
            cmdCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = DBNull.Value
          Else
            cmdCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = CType(blnfldProductTypeIsSubOp, Boolean)
          End If

          ' The row becomes permanent only when the caller commits stTransaction.
          cmdCommand.ExecuteNonQuery()
        End Using

      Catch err As System.Threading.ThreadAbortException
        objPerformanceTrace.Exception(err)

        Throw

      Catch err As Exception
        objPerformanceTrace.Exception(err)

        ' As in every overload, the inner exception is kept, so a constraint or timeout error
        ' raised inside the transaction stays visible to the caller.
        Throw New ApplicationException("clsDbPRODUCTTYPE.Insert: Error inserting record to table ""PRODUCTTYPE"": " & err.Message, err)

      End Try
    End Using

  End Sub

#End Region

End Class
