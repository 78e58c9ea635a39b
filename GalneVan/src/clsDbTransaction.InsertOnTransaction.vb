' Writes one row into the SQL Server table Transaction, using a connection and transaction the
' caller supplies, in three ways. The first takes column values as arguments and returns the key
' the database generates. The second also takes the key itself and turns identity insert on around
' its INSERT. The third reads its values from a typed row and writes the generated key back into
' that row. Each method binds every column to a named parameter of a fixed INSERT and, on the
' generated-key paths, reads the new key with a second command on the same connection and
' transaction. None of the methods opens, commits, rolls back or closes anything, so the caller
' owns the connection state and the outcome of the transaction.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbTransaction

#Region "Insert methods"

  ''' <summary>
  ''' inserts a new row in the database.
  ''' </summary>
  ''' <param name="scConnection">The connection to be used.</param> 
  ''' <param name="stTransaction">The transaction to be used.</param> 
  ''' <param name="strfldProductCode">Insert value for field fldProductCode</param>
  ''' <param name="strfldGradeCode">Insert value for field fldGradeCode</param>
  ''' <param name="blnfldTransactionFresh">Insert value for field fldTransactionFresh</param>
  ''' <param name="strfldPackageCode">Insert value for field fldPackageCode</param>
  ''' <param name="dtfldTransactionDateTime">Insert value for field fldTransactionDateTime</param>
  ''' <param name="intfldTransactionExpiryOffset">Insert value for field fldTransactionExpiryOffset</param>
  ''' <param name="dtfldTransactionExpiryDate">Insert value for field fldTransactionExpiryDate</param>
  ''' <param name="intfldTransactionPieces">Insert value for field fldTransactionPieces</param>
  ''' <param name="decfldTransactionNetWeight">Insert value for field fldTransactionNetWeight</param>
  ''' <param name="blnfldTransactionExport">Insert value for field fldTransactionExport</param>
  ''' <param name="shtfldOperatorCode">Insert value for field fldOperatorCode</param>
  ''' <param name="blnfldTransactionCarton">Insert value for field fldTransactionCarton</param>
  ''' <param name="lngfldProductEAN">Insert value for field fldProductEAN</param>
  ''' <param name="lngfldTransactionStateID">Insert value for field fldTransactionStateID</param>
  ''' <param name="blnfldTransactionSold">Insert value for field fldTransactionSold</param>
  ''' <param name="strfldTransactionPC">Insert value for field fldTransactionPC</param>
  ''' <param name="lngfldBatchID">Insert value for field fldBatchID</param>
  ''' <param name="blnfldTrasnactionMark">Insert value for field fldTrasnactionMark</param>
  ''' <param name="strfldTrasnactionNote">Insert value for field fldTrasnactionNote</param>
  ''' <param name="strfldTransactionSupplier">Insert value for field fldTransactionSupplier</param>
  ''' <param name="decfldTransactionPrice">Insert value for field fldTransactionPrice</param>
  ''' <param name="strfldTransactionCustomer">Insert value for field fldTransactionCustomer</param>
  ''' <param name="decfldTransactionTareWeight">Insert value for field fldTransactionTareWeight</param>
  ''' <param name="strfldExternalSerial">Insert value for field fldExternalSerial</param>
  ''' <param name="blnfldIsProcessed">Insert value for field fldIsProcessed</param>
  ''' <param name="decfldTransactionActualWeight">Insert value for field fldTransactionActualWeight</param>
  ''' <returns>the autoincrement value set</returns>
  ''' <exception cref="ApplicationException">
  ''' If an error occured which could not be catched, an ApplicationException is thrown with
  ''' the original exception as inner exception.
  ''' </exception>
  Friend Shared Function Insert(ByVal scConnection As SqlConnection, _
                                ByVal stTransaction As SqlTransaction, _
                                ByVal strfldProductCode As String, _
                                ByVal strfldGradeCode As String, _
                                ByVal blnfldTransactionFresh As Boolean, _
                                ByVal strfldPackageCode As String, _
                                ByVal dtfldTransactionDateTime As Date, _
                                ByVal intfldTransactionExpiryOffset As Integer, _
                                ByVal dtfldTransactionExpiryDate As Date, _
                                ByVal intfldTransactionPieces As Nullable(Of Integer), _
                                ByVal decfldTransactionNetWeight As Decimal, _
                                ByVal blnfldTransactionExport As Boolean, _
                                ByVal shtfldOperatorCode As Short, _
                                ByVal blnfldTransactionCarton As Boolean, _
                                ByVal lngfldProductEAN As Nullable(Of Long), _
                                ByVal lngfldTransactionStateID As Nullable(Of Long), _
                                ByVal blnfldTransactionSold As Nullable(Of Boolean), _
                                ByVal strfldTransactionPC As String, _
                                ByVal lngfldBatchID As Nullable(Of Long), _
                                ByVal blnfldTrasnactionMark As Nullable(Of Boolean), _
                                ByVal strfldTrasnactionNote As String, _
                                ByVal strfldTransactionSupplier As String, _
                                ByVal decfldTransactionPrice As Nullable(Of Decimal), _
                                ByVal strfldTransactionCustomer As String, _
                                ByVal decfldTransactionTareWeight As Nullable(Of Decimal), _
                                ByVal strfldExternalSerial As String, _
                                ByVal blnfldIsProcessed As Nullable(Of Boolean), _
                                ByVal decfldTransactionActualWeight As Nullable(Of Decimal)) As Long

    ' The trace object spans the whole call and is disposed when the Using block ends, whether the
    ' method returns normally or an exception leaves through either catch block.
    Using objTrace As New TraceObject()
      ' Building the SQL, binding, executing and reading the key all sit inside this Try, so every
      ' failure takes the same trace-and-wrap path below.
      Try
        ' The column list and the VALUES list are matched by position, so both must keep the same
        ' order and length. The parameters are bound by name, so their Add order below doesn't
        ' matter. The table name is bracketed because TRANSACTION is a T-SQL reserved word.
        ' fldTransactionID is left out so the database assigns it. Adding a column means changing
        ' the column list, the VALUES list and the bindings here and in the other two insert
        ' methods.
        Dim strSql As String = "INSERT INTO [Transaction] (" & _
          "[fldProductCode]" & _
          ", [fldGradeCode]" & _
          ", [fldTransactionFresh]" & _
          ", [fldPackageCode]" & _
          ", [fldTransactionDateTime]" & _
          ", [fldTransactionExpiryOffset]" & _
          ", [fldTransactionExpiryDate]" & _
          ", [fldTransactionPieces]" & _
          ", [fldTransactionNetWeight]" & _
          ", [fldTransactionExport]" & _
          ", [fldOperatorCode]" & _
          ", [fldTransactionCarton]" & _
          ", [fldProductEAN]" & _
          ", [fldTransactionStateID]" & _
          ", [fldTransactionSold]" & _
          ", [fldTransactionPC]" & _
          ", [fldBatchID]" & _
          ", [fldTrasnactionMark]" & _
          ", [fldTrasnactionNote]" & _
          ", [fldTransactionSupplier]" & _
          ", [fldTransactionPrice]" & _
          ", [fldTransactionCustomer]" & _
          ", [fldTransactionTareWeight]" & _
          ", [fldExternalSerial]" & _
          ", [fldIsProcessed]" & _
          ", [fldTransactionActualWeight]" & _
          ") VALUES (" & _
          "@fldProductCode" & _
          ", @fldGradeCode" & _
          ", @fldTransactionFresh" & _
          ", @fldPackageCode" & _
          ", @fldTransactionDateTime" & _
          ", @fldTransactionExpiryOffset" & _
          ", @fldTransactionExpiryDate" & _
          ", @fldTransactionPieces" & _
          ", @fldTransactionNetWeight" & _
          ", @fldTransactionExport" & _
          ", @fldOperatorCode" & _
          ", @fldTransactionCarton" & _
          ", @fldProductEAN" & _
          ", @fldTransactionStateID" & _
          ", @fldTransactionSold" & _
          ", @fldTransactionPC" & _
          ", @fldBatchID" & _
          ", @fldTrasnactionMark" & _
          ", @fldTrasnactionNote" & _
          ", @fldTransactionSupplier" & _
          ", @fldTransactionPrice" & _
          ", @fldTransactionCustomer" & _
          ", @fldTransactionTareWeight" & _
          ", @fldExternalSerial" & _
          ", @fldIsProcessed" & _
          ", @fldTransactionActualWeight" & _
          ")"

        ' The command is enlisted in the caller's transaction. SqlClient requires this whenever
        ' the connection has an open local transaction and refuses to run the command otherwise.
        ' The connection must already be open. Only the command is disposed here, never the
        ' connection or the transaction.
        Using cmdToExecute As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
          ' Sixty seconds is double SqlCommand's default of thirty. An insert blocked longer than
          ' that, for example by locks held by another transaction, fails with a timeout that
          ' reaches the caller as an ApplicationException.
          cmdToExecute.CommandTimeout = 60
          ' Non-nullable string arguments are assigned directly. An empty string is stored as an
          ' empty string, but Nothing leaves the parameter's Value null, which SqlClient treats as
          ' not supplied, so the command fails rather than storing NULL. The same applies to the
          ' grade and package codes.
          cmdToExecute.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
          cmdToExecute.Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = strfldGradeCode
          ' A Boolean goes to a bit column, so True is stored as 1 and False as 0.
          cmdToExecute.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = blnfldTransactionFresh
          cmdToExecute.Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = strfldPackageCode
          ' SQL datetime begins far later than the minimum of .NET Date, so a Date left at its
          ' default value overflows and the insert fails. datetime also stores fractional seconds
          ' at a coarser precision than Date, so the stored value can differ slightly from the one
          ' passed.
          cmdToExecute.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = dtfldTransactionDateTime
          cmdToExecute.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = intfldTransactionExpiryOffset
          cmdToExecute.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = dtfldTransactionExpiryDate
          ' Nullable arguments are split explicitly. With no value, the parameter gets
          ' DBNull.Value, which is what sends SQL NULL. Assigning the empty Nullable itself would
          ' box to Nothing and leave the parameter unsupplied, failing the command. Every nullable
          ' column below follows this pattern.
          If (intfldTransactionPieces.HasValue = False) Then
            cmdToExecute.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = DBNull.Value
          Else
            ' With a value, the Nullable boxes to a plain Integer, so 12 pieces is sent as int 12.
            cmdToExecute.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = intfldTransactionPieces
          End If
          ' Money keeps four decimal places, so a net weight such as 2.123456 can't be stored with
          ' all its digits, and a value beyond money's range makes the insert fail.
          cmdToExecute.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = decfldTransactionNetWeight
          cmdToExecute.Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = blnfldTransactionExport
          ' Short covers exactly the range of smallint, so any operator code the argument can hold
          ' fits the column type.
          cmdToExecute.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
          cmdToExecute.Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = blnfldTransactionCarton
          If (lngfldProductEAN.HasValue = False) Then
            cmdToExecute.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = lngfldProductEAN
          End If
          If (lngfldTransactionStateID.HasValue = False) Then
            cmdToExecute.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
          End If
          If (blnfldTransactionSold.HasValue = False) Then
            cmdToExecute.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = blnfldTransactionSold
          End If
          ' For strings, only Nothing maps to NULL. An empty string is sent and stored as an empty
          ' string, so a caller who wants NULL must pass Nothing.
          If (strfldTransactionPC Is Nothing) Then
            cmdToExecute.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = strfldTransactionPC
          End If
          If (lngfldBatchID.HasValue = False) Then
            cmdToExecute.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = lngfldBatchID
          End If
          If (blnfldTrasnactionMark.HasValue = False) Then
            cmdToExecute.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = blnfldTrasnactionMark
          End If
          If (strfldTrasnactionNote Is Nothing) Then
            cmdToExecute.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = strfldTrasnactionNote
          End If
          If (strfldTransactionSupplier Is Nothing) Then
            cmdToExecute.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = strfldTransactionSupplier
          End If
          ' Price is nullable here, unlike the net weight, and uses the same four-place money
          ' type.
          If (decfldTransactionPrice.HasValue = False) Then
            cmdToExecute.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = decfldTransactionPrice
          End If
          If (strfldTransactionCustomer Is Nothing) Then
            cmdToExecute.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = strfldTransactionCustomer
          End If
          If (decfldTransactionTareWeight.HasValue = False) Then
            cmdToExecute.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = decfldTransactionTareWeight
          End If
          If (strfldExternalSerial Is Nothing) Then
            ' The external serial is the one text value sent as NVarChar. The other text
            ' parameters go as VarChar. No Size is set on any of them, so SqlClient sizes each
            ' from the value it carries.
            cmdToExecute.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = strfldExternalSerial
          End If
          If (blnfldIsProcessed.HasValue = False) Then
            cmdToExecute.Parameters.Add("@fldIsProcessed", SqlDbType.Bit).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldIsProcessed", SqlDbType.Bit).Value = blnfldIsProcessed
          End If
          If (decfldTransactionActualWeight.HasValue = False) Then
            ' No Precision or Scale is set for this Decimal parameter, so SqlClient derives them
            ' from the value being sent. The other weights and the price use the fixed four-place
            ' money type instead.
            cmdToExecute.Parameters.Add("@fldTransactionActualWeight", SqlDbType.Decimal).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldTransactionActualWeight", SqlDbType.Decimal).Value = decfldTransactionActualWeight
          End If
          ' The affected-row count is ignored. A failure such as a constraint violation raises a
          ' SqlException, which is wrapped below, and in that case no key is read.
          cmdToExecute.ExecuteNonQuery()
        End Using

        ' This separate command runs on the same connection and transaction, so it shares the
        ' session. @@Identity returns the last identity value that session generated, which is the
        ' INSERT's key provided nothing else in the session generated one in between.
        Using cmdToExecute As SqlCommand = New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
          cmdToExecute.CommandTimeout = 60
          ' @@Identity arrives as a numeric value boxed as Decimal, and CType narrows it to Long,
          ' so Decimal 1042 becomes 1042L. If it comes back NULL, CType on DBNull throws
          ' InvalidCastException, which the general catch wraps. Assigning to the function name
          ' sets the return value.
          Insert = CType(cmdToExecute.ExecuteScalar(), Long)
        End Using

      Catch ex As System.Threading.ThreadAbortException
        ' Thread aborts are caught ahead of the general handler so they are traced and then
        ' propagate unchanged instead of being wrapped in an ApplicationException.
        objTrace.Exception(ex)
        ' Throw with no operand rethrows the same exception object with its original stack trace.
        Throw
      Catch eex As Exception
        ' Every other failure, including a SqlException, a timeout or the key cast, is traced
        ' first so the original error is recorded before it is wrapped.
        objTrace.Exception(eex)
        ' The message names the method and table and appends the original message, and the
        ' original stays available as InnerException. Callers therefore catch
        ' ApplicationException, not SqlException.
        Throw New ApplicationException("clsDbTransaction.Insert: Error inserting record to table ""Transaction"": " & eex.Message, eex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' inserts a new row in the database.
  ''' </summary>
  ''' <param name="scConnection">The connection to be used.</param> 
  ''' <param name="stTransaction">The transaction to be used.</param> 
  ''' <param name="lngfldTransactionID">Insert value for field fldTransactionID</param>
  ''' <param name="strfldProductCode">Insert value for field fldProductCode</param>
  ''' <param name="strfldGradeCode">Insert value for field fldGradeCode</param>
  ''' <param name="blnfldTransactionFresh">Insert value for field fldTransactionFresh</param>
  ''' <param name="strfldPackageCode">Insert value for field fldPackageCode</param>
  ''' <param name="dtfldTransactionDateTime">Insert value for field fldTransactionDateTime</param>
  ''' <param name="intfldTransactionExpiryOffset">Insert value for field fldTransactionExpiryOffset</param>
  ''' <param name="dtfldTransactionExpiryDate">Insert value for field fldTransactionExpiryDate</param>
  ''' <param name="intfldTransactionPieces">Insert value for field fldTransactionPieces</param>
  ''' <param name="decfldTransactionNetWeight">Insert value for field fldTransactionNetWeight</param>
  ''' <param name="blnfldTransactionExport">Insert value for field fldTransactionExport</param>
  ''' <param name="shtfldOperatorCode">Insert value for field fldOperatorCode</param>
  ''' <param name="blnfldTransactionCarton">Insert value for field fldTransactionCarton</param>
  ''' <param name="lngfldProductEAN">Insert value for field fldProductEAN</param>
  ''' <param name="lngfldTransactionStateID">Insert value for field fldTransactionStateID</param>
  ''' <param name="blnfldTransactionSold">Insert value for field fldTransactionSold</param>
  ''' <param name="strfldTransactionPC">Insert value for field fldTransactionPC</param>
  ''' <param name="lngfldBatchID">Insert value for field fldBatchID</param>
  ''' <param name="blnfldTrasnactionMark">Insert value for field fldTrasnactionMark</param>
  ''' <param name="strfldTrasnactionNote">Insert value for field fldTrasnactionNote</param>
  ''' <param name="strfldTransactionSupplier">Insert value for field fldTransactionSupplier</param>
  ''' <param name="decfldTransactionPrice">Insert value for field fldTransactionPrice</param>
  ''' <param name="strfldTransactionCustomer">Insert value for field fldTransactionCustomer</param>
  ''' <param name="decfldTransactionTareWeight">Insert value for field fldTransactionTareWeight</param>
  ''' <param name="strfldExternalSerial">Insert value for field fldExternalSerial</param>
  ''' <param name="blnfldIsProcessed">Insert value for field fldIsProcessed</param>
  ''' <param name="decfldTransactionActualWeight">Insert value for field fldTransactionActualWeight</param>
  ''' <exception cref="ApplicationException">
  ''' If an error occured which could not be catched, an ApplicationException is thrown with
  ''' the original exception as inner exception.
  ''' </exception>
  Friend Shared Sub Insert(ByVal scConnection As SqlConnection, _
                           ByVal stTransaction As SqlTransaction, _
                           ByVal lngfldTransactionID As Long, _
                           ByVal strfldProductCode As String, _
                           ByVal strfldGradeCode As String, _
                           ByVal blnfldTransactionFresh As Boolean, _
                           ByVal strfldPackageCode As String, _
                           ByVal dtfldTransactionDateTime As Date, _
                           ByVal intfldTransactionExpiryOffset As Integer, _
                           ByVal dtfldTransactionExpiryDate As Date, _
                           ByVal intfldTransactionPieces As Nullable(Of Integer), _
                           ByVal decfldTransactionNetWeight As Decimal, _
                           ByVal blnfldTransactionExport As Boolean, _
                           ByVal shtfldOperatorCode As Short, _
                           ByVal blnfldTransactionCarton As Boolean, _
                           ByVal lngfldProductEAN As Nullable(Of Long), _
                           ByVal lngfldTransactionStateID As Nullable(Of Long), _
                           ByVal blnfldTransactionSold As Nullable(Of Boolean), _
                           ByVal strfldTransactionPC As String, _
                           ByVal lngfldBatchID As Nullable(Of Long), _
                           ByVal blnfldTrasnactionMark As Nullable(Of Boolean), _
                           ByVal strfldTrasnactionNote As String, _
                           ByVal strfldTransactionSupplier As String, _
                           ByVal decfldTransactionPrice As Nullable(Of Decimal), _
                           ByVal strfldTransactionCustomer As String, _
                           ByVal decfldTransactionTareWeight As Nullable(Of Decimal), _
                           ByVal strfldExternalSerial As String, _
                           ByVal blnfldIsProcessed As Nullable(Of Boolean), _
                           ByVal decfldTransactionActualWeight As Nullable(Of Decimal))

    ' This overload is chosen when the caller passes a Long key as the third argument. It returns
    ' nothing because the caller already knows the key.
    Using objTrace As New TraceObject()
      Try
        ' The whole batch runs as one command: ON, then the INSERT with an explicit
        ' fldTransactionID, then OFF. SQL Server rejects an explicit value for an identity column
        ' unless IDENTITY_INSERT is ON for that table in the session, and only one table per
        ' session may have it ON at a time. When the supplied key exceeds the current identity
        ' value, SQL Server adopts it, so inserting 500 where the current identity is 100 makes
        ' later generated keys continue after 500.
        Dim strSql As String = "SET IDENTITY_INSERT [Transaction] ON; INSERT INTO [Transaction] (" & _
          "[fldTransactionID]" & _
          ", [fldProductCode]" & _
          ", [fldGradeCode]" & _
          ", [fldTransactionFresh]" & _
          ", [fldPackageCode]" & _
          ", [fldTransactionDateTime]" & _
          ", [fldTransactionExpiryOffset]" & _
          ", [fldTransactionExpiryDate]" & _
          ", [fldTransactionPieces]" & _
          ", [fldTransactionNetWeight]" & _
          ", [fldTransactionExport]" & _
          ", [fldOperatorCode]" & _
          ", [fldTransactionCarton]" & _
          ", [fldProductEAN]" & _
          ", [fldTransactionStateID]" & _
          ", [fldTransactionSold]" & _
          ", [fldTransactionPC]" & _
          ", [fldBatchID]" & _
          ", [fldTrasnactionMark]" & _
          ", [fldTrasnactionNote]" & _
          ", [fldTransactionSupplier]" & _
          ", [fldTransactionPrice]" & _
          ", [fldTransactionCustomer]" & _
          ", [fldTransactionTareWeight]" & _
          ", [fldExternalSerial]" & _
          ", [fldIsProcessed]" & _
          ", [fldTransactionActualWeight]" & _
          ") VALUES (" & _
          "@fldTransactionID" & _
          ", @fldProductCode" & _
          ", @fldGradeCode" & _
          ", @fldTransactionFresh" & _
          ", @fldPackageCode" & _
          ", @fldTransactionDateTime" & _
          ", @fldTransactionExpiryOffset" & _
          ", @fldTransactionExpiryDate" & _
          ", @fldTransactionPieces" & _
          ", @fldTransactionNetWeight" & _
          ", @fldTransactionExport" & _
          ", @fldOperatorCode" & _
          ", @fldTransactionCarton" & _
          ", @fldProductEAN" & _
          ", @fldTransactionStateID" & _
          ", @fldTransactionSold" & _
          ", @fldTransactionPC" & _
          ", @fldBatchID" & _
          ", @fldTrasnactionMark" & _
          ", @fldTrasnactionNote" & _
          ", @fldTransactionSupplier" & _
          ", @fldTransactionPrice" & _
          ", @fldTransactionCustomer" & _
          ", @fldTransactionTareWeight" & _
          ", @fldExternalSerial" & _
          ", @fldIsProcessed" & _
          ", @fldTransactionActualWeight" & _
          "); SET IDENTITY_INSERT [Transaction] OFF"

        ' The command is enlisted in the caller's transaction, so this row commits or rolls back
        ' together with the caller's other work.
        Using cmdToExecute As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
          cmdToExecute.CommandTimeout = 60
          ' The key is sent exactly as given. If the column enforces uniqueness and the key
          ' already exists, the insert fails and reaches the caller as an ApplicationException.
          cmdToExecute.Parameters.Add("@fldTransactionID", SqlDbType.BigInt).Value = lngfldTransactionID
          cmdToExecute.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
          cmdToExecute.Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = strfldGradeCode
          cmdToExecute.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = blnfldTransactionFresh
          cmdToExecute.Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = strfldPackageCode
          cmdToExecute.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = dtfldTransactionDateTime
          cmdToExecute.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = intfldTransactionExpiryOffset
          cmdToExecute.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = dtfldTransactionExpiryDate
          ' The mapping of Nothing to DBNull here matches the generated-key overload exactly, so
          ' both paths store the same NULLs for the same input.
          If (intfldTransactionPieces.HasValue = False) Then
            cmdToExecute.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = intfldTransactionPieces
          End If
          cmdToExecute.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = decfldTransactionNetWeight
          cmdToExecute.Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = blnfldTransactionExport
          cmdToExecute.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
          cmdToExecute.Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = blnfldTransactionCarton
          If (lngfldProductEAN.HasValue = False) Then
            cmdToExecute.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = lngfldProductEAN
          End If
          If (lngfldTransactionStateID.HasValue = False) Then
            cmdToExecute.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
          End If
          If (blnfldTransactionSold.HasValue = False) Then
            cmdToExecute.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = blnfldTransactionSold
          End If
          If (strfldTransactionPC Is Nothing) Then
            cmdToExecute.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = strfldTransactionPC
          End If
          If (lngfldBatchID.HasValue = False) Then
            cmdToExecute.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = lngfldBatchID
          End If
          If (blnfldTrasnactionMark.HasValue = False) Then
            cmdToExecute.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = blnfldTrasnactionMark
          End If
          If (strfldTrasnactionNote Is Nothing) Then
            cmdToExecute.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = strfldTrasnactionNote
          End If
          If (strfldTransactionSupplier Is Nothing) Then
            cmdToExecute.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = strfldTransactionSupplier
          End If
          If (decfldTransactionPrice.HasValue = False) Then
            cmdToExecute.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = decfldTransactionPrice
          End If
          If (strfldTransactionCustomer Is Nothing) Then
            cmdToExecute.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = strfldTransactionCustomer
          End If
          If (decfldTransactionTareWeight.HasValue = False) Then
            cmdToExecute.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = decfldTransactionTareWeight
          End If
          If (strfldExternalSerial Is Nothing) Then
            cmdToExecute.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = strfldExternalSerial
          End If
          If (blnfldIsProcessed.HasValue = False) Then
            cmdToExecute.Parameters.Add("@fldIsProcessed", SqlDbType.Bit).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldIsProcessed", SqlDbType.Bit).Value = blnfldIsProcessed
          End If
          If (decfldTransactionActualWeight.HasValue = False) Then
            cmdToExecute.Parameters.Add("@fldTransactionActualWeight", SqlDbType.Decimal).Value = DBNull.Value
          Else
            cmdToExecute.Parameters.Add("@fldTransactionActualWeight", SqlDbType.Decimal).Value = decfldTransactionActualWeight
          End If
          ' No @@Identity read follows, since the key was supplied. IDENTITY_INSERT is switched
          ' off by the final statement of this same batch.
          cmdToExecute.ExecuteNonQuery()
        End Using
      Catch ex As System.Threading.ThreadAbortException
        ' As in the other overload, a thread abort is traced and rethrown as-is rather than
        ' wrapped.
        objTrace.Exception(ex)
        Throw
      Catch eex As Exception
        objTrace.Exception(eex)
        ' The inner exception carries the database error, for example a duplicate key violation
        ' caused by the supplied ID.
        Throw New ApplicationException("clsDbTransaction.Insert: Error inserting record to table ""Transaction"": " & eex.Message, eex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' inserts a new row in the database without taking care of the autoincrement values.
  ''' </summary>
  ''' <param name="scConnection">The connection to be used.</param> 
  ''' <param name="stTransaction">The transaction to be used.</param> 
  ''' <param name="drRow">The datarow to be used.</param> 
  ''' <exception cref="ApplicationException">
  ''' If an error occured which could not be catched, an ApplicationException is thrown with
  ''' the original exception as inner exception.
  ''' </exception>
  Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, _
                                   ByVal stTransaction As SqlTransaction, _
                                   ByVal drRow As clsDbTransaction.clsDrTransaction)
    ' Values come from a typed data row instead of arguments, and the generated key is written
    ' back into that same row, so the caller's row object is changed by the call.
    Using objTrace As New TraceObject()
      Try
        Dim strSql As String
        ' This uses the same column list as the generated-key Insert, so whatever the row holds in
        ' fldTransactionID is not sent.
        strSql = "INSERT INTO [Transaction] (" & _
          "[fldProductCode]" & _
          ", [fldGradeCode]" & _
          ", [fldTransactionFresh]" & _
          ", [fldPackageCode]" & _
          ", [fldTransactionDateTime]" & _
          ", [fldTransactionExpiryOffset]" & _
          ", [fldTransactionExpiryDate]" & _
          ", [fldTransactionPieces]" & _
          ", [fldTransactionNetWeight]" & _
          ", [fldTransactionExport]" & _
          ", [fldOperatorCode]" & _
          ", [fldTransactionCarton]" & _
          ", [fldProductEAN]" & _
          ", [fldTransactionStateID]" & _
          ", [fldTransactionSold]" & _
          ", [fldTransactionPC]" & _
          ", [fldBatchID]" & _
          ", [fldTrasnactionMark]" & _
          ", [fldTrasnactionNote]" & _
          ", [fldTransactionSupplier]" & _
          ", [fldTransactionPrice]" & _
          ", [fldTransactionCustomer]" & _
          ", [fldTransactionTareWeight]" & _
          ", [fldExternalSerial]" & _
          ", [fldIsProcessed]" & _
          ", [fldTransactionActualWeight]" & _
          ") VALUES (" & _
          "@fldProductCode" & _
          ", @fldGradeCode" & _
          ", @fldTransactionFresh" & _
          ", @fldPackageCode" & _
          ", @fldTransactionDateTime" & _
          ", @fldTransactionExpiryOffset" & _
          ", @fldTransactionExpiryDate" & _
          ", @fldTransactionPieces" & _
          ", @fldTransactionNetWeight" & _
          ", @fldTransactionExport" & _
          ", @fldOperatorCode" & _
          ", @fldTransactionCarton" & _
          ", @fldProductEAN" & _
          ", @fldTransactionStateID" & _
          ", @fldTransactionSold" & _
          ", @fldTransactionPC" & _
          ", @fldBatchID" & _
          ", @fldTrasnactionMark" & _
          ", @fldTrasnactionNote" & _
          ", @fldTransactionSupplier" & _
          ", @fldTransactionPrice" & _
          ", @fldTransactionCustomer" & _
          ", @fldTransactionTareWeight" & _
          ", @fldExternalSerial" & _
          ", @fldIsProcessed" & _
          ", @fldTransactionActualWeight" & _
          ")"
        ' The command is enlisted in the caller's transaction, and the connection must already be
        ' open.
        Using cmdToExecute As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
          cmdToExecute.CommandTimeout = 60
          ' Row values pass straight through with no Nothing or HasValue branching. A column
          ' holding DBNull sends SQL NULL, so the row's own null state decides which columns end
          ' up NULL. Each value is read by its field-name member, which must match the row's
          ' column name.
          cmdToExecute.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCode)
          cmdToExecute.Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = drRow(FieldNamefldGradeCode)
          cmdToExecute.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionFresh)
          cmdToExecute.Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = drRow(FieldNamefldPackageCode)
          cmdToExecute.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = drRow(FieldNamefldTransactionDateTime)
          cmdToExecute.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = drRow(FieldNamefldTransactionExpiryOffset)
          cmdToExecute.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = drRow(FieldNamefldTransactionExpiryDate)
          cmdToExecute.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = drRow(FieldNamefldTransactionPieces)
          ' The money type applies here too, so a net weight with more than four decimal places in
          ' the row is not stored with all its digits.
          cmdToExecute.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = drRow(FieldNamefldTransactionNetWeight)
          cmdToExecute.Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionExport)
          cmdToExecute.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
          cmdToExecute.Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionCarton)
          cmdToExecute.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = drRow(FieldNamefldProductEAN)
          cmdToExecute.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = drRow(FieldNamefldTransactionStateID)
          cmdToExecute.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionSold)
          cmdToExecute.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionPC)
          cmdToExecute.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = drRow(FieldNamefldBatchID)
          cmdToExecute.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = drRow(FieldNamefldTrasnactionMark)
          cmdToExecute.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = drRow(FieldNamefldTrasnactionNote)
          cmdToExecute.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionSupplier)
          cmdToExecute.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = drRow(FieldNamefldTransactionPrice)
          cmdToExecute.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionCustomer)
          cmdToExecute.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = drRow(FieldNamefldTransactionTareWeight)
          ' As in the other methods, the external serial is the one value sent as NVarChar.
          cmdToExecute.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = drRow(FieldNamefldExternalSerial)
          cmdToExecute.Parameters.Add("@fldIsProcessed", SqlDbType.Bit).Value = drRow(FieldNamefldIsProcessed)
          cmdToExecute.Parameters.Add("@fldTransactionActualWeight", SqlDbType.Decimal).Value = drRow(FieldNamefldTransactionActualWeight)
          ' If this throws, the key read below never runs, and the row's key column keeps whatever
          ' it held before the call.
          cmdToExecute.ExecuteNonQuery()
        End Using

        ' The key read shares the INSERT's session through the same connection and transaction,
        ' which is what lets @@Identity report this insert's key.
        Using cmdToExecute As SqlCommand = New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
          cmdToExecute.CommandTimeout = 60
          ' The raw scalar is stored into the row's key column without a cast, so converting the
          ' Decimal to the column's type is left to the row. After success the row carries the
          ' database-assigned key, for example 1043 for the row inserted after 1042 when the
          ' identity steps by one.
          drRow(FieldNamefldTransactionID) = cmdToExecute.ExecuteScalar()
        End Using

      Catch ex As System.Threading.ThreadAbortException
        ' A thread abort is traced and rethrown unchanged, never wrapped.
        objTrace.Exception(ex)
        Throw
      Catch eex As Exception
        objTrace.Exception(eex)
        ' The message names InsertAutoKeys, which tells this path apart from the two Insert
        ' overloads when the wrapped error is read.
        Throw New ApplicationException("clsDbTransaction.InsertAutoKeys: Error inserting record to table ""Transaction"": " & eex.Message, eex)
      End Try
    End Using

  End Sub

#End Region

End Class
