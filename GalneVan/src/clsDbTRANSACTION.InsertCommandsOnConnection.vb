' Three shared routines each write one row into the TRANSACTION table through a SqlConnection the
' caller passes in. Insert takes every column as a separate argument and supplies the identity key
' itself. InsertManualKeys does the same but reads the values from a clsDrTRANSACTION row.
' InsertAutoKeys lets the server generate the key and then copies it back into the row. None of
' them opens or closes the connection, so the caller must pass one that is already open and
' remains its owner. Each routine gives its commands a five-second timeout, records failures on a
' modPerformance.TraceObject and rethrows them.
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbTRANSACTION

  ''' <summary>
  ''' Nullable arguments, and the string arguments from strfldTransactionPC onward, become SQL NULL
  ''' when they are Nothing. The other value-type arguments are always sent as real values, so a
  ''' Date argument left unset is written as Date's default value rather than NULL.
  ''' </summary>
  Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal lngfldTransactionID As Long, ByVal strfldProductCode As String, ByVal strfldGradeCode As String, ByVal blnfldTransactionFresh As Boolean, ByVal strfldPackageCode As String, ByVal dtfldTransactionDateTime As Date, ByVal intfldTransactionExpiryOffset As Integer, ByVal dtfldTransactionExpiryDate As Date, ByVal intfldTransactionPieces As Nullable(Of Integer), ByVal decfldTransactionNetWeight As Decimal, ByVal blnfldTransactionExport As Boolean, ByVal shtfldOperatorCode As Short, ByVal blnfldTransactionCarton As Boolean, ByVal lngfldProductEAN As Nullable(Of Long), ByVal lngfldTransactionStateID As Nullable(Of Long), ByVal blnfldTransactionSold As Nullable(Of Boolean), ByVal strfldTransactionPC As String, ByVal lngfldBatchID As Nullable(Of Long), ByVal blnfldTrasnactionMark As Nullable(Of Boolean), ByVal strfldTrasnactionNote As String, ByVal strfldTransactionSupplier As String, ByVal decfldTransactionTareWeight As Nullable(Of Decimal), ByVal decfldTransactionPrice As Nullable(Of Decimal), ByVal strfldTransactionCustomer As String, ByVal strfldExternalSerial As String)
    ' The trace object lives in a Using block, so it is disposed when the method leaves, whether
    ' the insert succeeds or an exception is rethrown from the Catch blocks.
    Using TraceObject As New modPerformance.TraceObject
      Try
        ' IDENTITY_INSERT is switched on and off inside the same batch so an explicit value can be
        ' written to the identity column fldTransactionID. SQL Server lets only one table per
        ' session have it on at a time. The column list and the VALUES list must keep the same
        ' order, or values land in the wrong columns.
        Dim SqlInsertCommand As String = "SET IDENTITY_INSERT [TRANSACTION] ON; INSERT INTO [TRANSACTION] (" & "[fldTransactionID], " & "[fldProductCode], " & "[fldGradeCode], " & "[fldTransactionFresh], " & "[fldPackageCode], " & "[fldTransactionDateTime], " & "[fldTransactionExpiryOffset], " & "[fldTransactionExpiryDate], " & "[fldTransactionPieces], " & "[fldTransactionNetWeight], " & "[fldTransactionExport], " & "[fldOperatorCode], " & "[fldTransactionCarton], " & "[fldProductEAN], " & "[fldTransactionStateID], " & "[fldTransactionSold], " & "[fldTransactionPC], " & "[fldBatchID], " & "[fldTrasnactionMark], " & "[fldTrasnactionNote], " & "[fldTransactionSupplier], " & "[fldTransactionTareWeight], " & "[fldTransactionPrice], " & "[fldTransactionCustomer], " & "[fldExternalSerial]" & ") VALUES (" & "@fldTransactionID, " & "@fldProductCode, " & "@fldGradeCode, " & "@fldTransactionFresh, " & "@fldPackageCode, " & "@fldTransactionDateTime, " & "@fldTransactionExpiryOffset, " & "@fldTransactionExpiryDate, " & "@fldTransactionPieces, " & "@fldTransactionNetWeight, " & "@fldTransactionExport, " & "@fldOperatorCode, " & "@fldTransactionCarton, " & "@fldProductEAN, " & "@fldTransactionStateID, " & "@fldTransactionSold, " & "@fldTransactionPC, " & "@fldBatchID, " & "@fldTrasnactionMark, " & "@fldTrasnactionNote, " & "@fldTransactionSupplier, " & "@fldTransactionTareWeight, " & "@fldTransactionPrice, " & "@fldTransactionCustomer, " & "@fldExternalSerial" & "); SET IDENTITY_INSERT [TRANSACTION] OFF"
        Using scmInsert As New SqlCommand(SqlInsertCommand, scConnection)
          With scmInsert
            ' The timeout is in seconds, down from ADO.NET's default of 30. A slower insert raises
            ' a SqlException, which reaches the general Catch below and is wrapped there.
            .CommandTimeout = 5
            ' Parameters are matched to the placeholders by name, not by order, so each name here
            ' must match its @ placeholder in the SQL text exactly.
            .Parameters.Add("@fldTransactionID", SqlDbType.BigInt).Value = lngfldTransactionID
            ' No size is given for VarChar, so ADO.NET takes the size from the length of the value
            ' being sent.
            .Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
            .Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = strfldGradeCode
            .Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = blnfldTransactionFresh
            .Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = strfldPackageCode
            .Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = dtfldTransactionDateTime
            .Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = intfldTransactionExpiryOffset
            .Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = dtfldTransactionExpiryDate
            ' A Nullable with no value compares equal to Nothing here. DBNull.Value is needed
            ' because a parameter whose Value is Nothing counts as not supplied, and the server
            ' rejects the command instead of storing NULL.
            If intfldTransactionPieces Is Nothing Then
              .Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = DBNull.Value
            Else
              ' Assigning the Nullable to the Object-typed Value boxes the underlying Integer, so
              ' the parameter receives a plain number.
              .Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = intfldTransactionPieces
            End If

            ' The weight is sent as SQL money, which has a fixed scale of four decimal places. A
            ' weight of 12.5, for example, is stored as 12.5000.
            .Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = decfldTransactionNetWeight
            .Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = blnfldTransactionExport
            ' SmallInt covers -32768 to 32767, the same range as the Short argument, so no value
            ' can overflow at this step.
            .Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
            .Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = blnfldTransactionCarton
            If lngfldProductEAN Is Nothing Then
              .Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = DBNull.Value
            Else
              .Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = lngfldProductEAN
            End If

            If lngfldTransactionStateID Is Nothing Then
              .Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = DBNull.Value
            Else
              .Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
            End If

            If blnfldTransactionSold Is Nothing Then
              .Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = DBNull.Value
            Else
              .Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = blnfldTransactionSold
            End If

            ' Only Nothing is mapped to NULL. An empty string is not Nothing, so "" is stored as
            ' an empty string and not as NULL. The same holds for the other string columns below.
            If strfldTransactionPC Is Nothing Then
              .Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = DBNull.Value
            Else
              .Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = strfldTransactionPC
            End If

            If lngfldBatchID Is Nothing Then
              .Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = DBNull.Value
            Else
              .Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = lngfldBatchID
            End If

            If blnfldTrasnactionMark Is Nothing Then
              .Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = DBNull.Value
            Else
              .Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = blnfldTrasnactionMark
            End If

            If strfldTrasnactionNote Is Nothing Then
              .Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = DBNull.Value
            Else
              .Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = strfldTrasnactionNote
            End If

            If strfldTransactionSupplier Is Nothing Then
              .Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = DBNull.Value
            Else
              .Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = strfldTransactionSupplier
            End If

            If decfldTransactionTareWeight Is Nothing Then
              .Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = DBNull.Value
            Else
              .Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = decfldTransactionTareWeight
            End If

            If decfldTransactionPrice Is Nothing Then
              .Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = DBNull.Value
            Else
              .Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = decfldTransactionPrice
            End If

            If strfldTransactionCustomer Is Nothing Then
              .Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = DBNull.Value
            Else
              .Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = strfldTransactionCustomer
            End If

            If strfldExternalSerial Is Nothing Then
              ' This column is sent as NVarChar, so Unicode text is kept as is. The VarChar
              ' columns above carry non-Unicode strings.
              .Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = DBNull.Value
            Else
              .Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = strfldExternalSerial
            End If


            ' The row count that ExecuteNonQuery returns is not checked. Success is judged only by
            ' the absence of an exception.
            .ExecuteNonQuery()
          End With
        End Using
      Catch ex As System.Threading.ThreadAbortException
        ' The exception is recorded on the trace object before it leaves the method, so aborted
        ' calls still appear in the trace.
        TraceObject.Exception(ex)
        Throw
      Catch ex As Exception
        TraceObject.Exception(ex)
        ' The original exception is kept as InnerException. Its message is copied into the new
        ' text after the method and table names, so callers see the SQL error without unwrapping.
        Throw New ApplicationException("clsDbTRANSACTION.Insert: Error inserting record to table ""TRANSACTION"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' The TRANSACTION row is inserted without fldTransactionID, letting the server assign the
  ''' identity value. That value is then read back and written into drRow's key field, so the caller
  ''' can use the new key after the call returns. Values are passed through exactly as the row holds
  ''' them. Unlike Insert, no Nothing-to-DBNull mapping is done here.
  ''' </summary>
  Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrTRANSACTION)
    Using TraceObject As New modPerformance.TraceObject
      Try
        ' The identity column is left out of both lists and IDENTITY_INSERT is not touched, so SQL
        ' Server generates the next key itself.
        Dim SqlInsertCommand As String = "INSERT INTO [TRANSACTION] (" & "[fldProductCode], " & "[fldGradeCode], " & "[fldTransactionFresh], " & "[fldPackageCode], " & "[fldTransactionDateTime], " & "[fldTransactionExpiryOffset], " & "[fldTransactionExpiryDate], " & "[fldTransactionPieces], " & "[fldTransactionNetWeight], " & "[fldTransactionExport], " & "[fldOperatorCode], " & "[fldTransactionCarton], " & "[fldProductEAN], " & "[fldTransactionStateID], " & "[fldTransactionSold], " & "[fldTransactionPC], " & "[fldBatchID], " & "[fldTrasnactionMark], " & "[fldTrasnactionNote], " & "[fldTransactionSupplier], " & "[fldTransactionTareWeight], " & "[fldTransactionPrice], " & "[fldTransactionCustomer], " & "[fldExternalSerial]" & ") VALUES (" & "@fldProductCode, " & "@fldGradeCode, " & "@fldTransactionFresh, " & "@fldPackageCode, " & "@fldTransactionDateTime, " & "@fldTransactionExpiryOffset, " & "@fldTransactionExpiryDate, " & "@fldTransactionPieces, " & "@fldTransactionNetWeight, " & "@fldTransactionExport, " & "@fldOperatorCode, " & "@fldTransactionCarton, " & "@fldProductEAN, " & "@fldTransactionStateID, " & "@fldTransactionSold, " & "@fldTransactionPC, " & "@fldBatchID, " & "@fldTrasnactionMark, " & "@fldTrasnactionNote, " & "@fldTransactionSupplier, " & "@fldTransactionTareWeight, " & "@fldTransactionPrice, " & "@fldTransactionCustomer, " & "@fldExternalSerial" & ")"
        Using scmInsert As New SqlCommand(SqlInsertCommand, scConnection)
          With scmInsert
            .CommandTimeout = 5
            ' Each row value goes straight into a typed parameter, and ADO.NET converts it to the
            ' given SqlDbType when the command runs. A value that cannot be converted fails at
            ' ExecuteNonQuery and is wrapped by the general Catch.
            .Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCode)
            .Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = drRow(FieldNamefldGradeCode)
            .Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionFresh)
            .Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = drRow(FieldNamefldPackageCode)
            .Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = drRow(FieldNamefldTransactionDateTime)
            .Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = drRow(FieldNamefldTransactionExpiryOffset)
            .Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = drRow(FieldNamefldTransactionExpiryDate)
            .Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = drRow(FieldNamefldTransactionPieces)
            .Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = drRow(FieldNamefldTransactionNetWeight)
            .Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionExport)
            .Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
            .Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionCarton)
            .Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = drRow(FieldNamefldProductEAN)
            .Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = drRow(FieldNamefldTransactionStateID)
            .Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionSold)
            .Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionPC)
            .Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = drRow(FieldNamefldBatchID)
            .Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = drRow(FieldNamefldTrasnactionMark)
            .Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = drRow(FieldNamefldTrasnactionNote)
            .Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionSupplier)
            .Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = drRow(FieldNamefldTransactionTareWeight)
            .Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = drRow(FieldNamefldTransactionPrice)
            .Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionCustomer)
            .Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = drRow(FieldNamefldExternalSerial)
            ' This insert must run before the identity query below, and on the same connection.
            ' The identity value belongs to the session and exists only after this statement has
            ' run.
            .ExecuteNonQuery()
          End With
        End Using

        ' @@Identity returns the last identity value the session created in any scope. If a
        ' trigger on TRANSACTION inserts into another table that has an identity column, this
        ' returns the trigger's value instead of the new transaction key.
        Using scmSelect As New SqlCommand("SELECT @@Identity", scConnection)
          ' This read-back has the same five-second limit as the insert. If it times out, the row
          ' has been inserted but drRow keeps its old key value.
          scmSelect.CommandTimeout = 5
          ' SELECT @@Identity returns a numeric value that arrives as a boxed Decimal, for example
          ' 1043D. The row's indexer receives it as is and stores it in the key field.
          drRow(FieldNamefldTransactionID) = scmSelect.ExecuteScalar
        End Using

      Catch ex As System.Threading.ThreadAbortException
        TraceObject.Exception(ex)
        Throw
      Catch ex As Exception
        TraceObject.Exception(ex)
        Throw New ApplicationException("clsDbTRANSACTION.InsertAutoKeys: Error inserting record to table ""TRANSACTION"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' This works like Insert, but all 25 values, key included, are read from drRow. The key field
  ''' must already hold the value to write. A key that already exists in the table makes the server
  ''' reject the insert, and that error reaches the caller wrapped in ApplicationException.
  ''' </summary>
  Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrTRANSACTION)
    Using TraceObject As New modPerformance.TraceObject
      Try
        ' The SQL text is the same as in Insert. The IDENTITY_INSERT ON/OFF pair around it allows
        ' the row's own key to be written to the identity column.
        Dim SqlInsertCommand As String = "SET IDENTITY_INSERT [TRANSACTION] ON; INSERT INTO [TRANSACTION] (" & "[fldTransactionID], " & "[fldProductCode], " & "[fldGradeCode], " & "[fldTransactionFresh], " & "[fldPackageCode], " & "[fldTransactionDateTime], " & "[fldTransactionExpiryOffset], " & "[fldTransactionExpiryDate], " & "[fldTransactionPieces], " & "[fldTransactionNetWeight], " & "[fldTransactionExport], " & "[fldOperatorCode], " & "[fldTransactionCarton], " & "[fldProductEAN], " & "[fldTransactionStateID], " & "[fldTransactionSold], " & "[fldTransactionPC], " & "[fldBatchID], " & "[fldTrasnactionMark], " & "[fldTrasnactionNote], " & "[fldTransactionSupplier], " & "[fldTransactionTareWeight], " & "[fldTransactionPrice], " & "[fldTransactionCustomer], " & "[fldExternalSerial]" & ") VALUES (" & "@fldTransactionID, " & "@fldProductCode, " & "@fldGradeCode, " & "@fldTransactionFresh, " & "@fldPackageCode, " & "@fldTransactionDateTime, " & "@fldTransactionExpiryOffset, " & "@fldTransactionExpiryDate, " & "@fldTransactionPieces, " & "@fldTransactionNetWeight, " & "@fldTransactionExport, " & "@fldOperatorCode, " & "@fldTransactionCarton, " & "@fldProductEAN, " & "@fldTransactionStateID, " & "@fldTransactionSold, " & "@fldTransactionPC, " & "@fldBatchID, " & "@fldTrasnactionMark, " & "@fldTrasnactionNote, " & "@fldTransactionSupplier, " & "@fldTransactionTareWeight, " & "@fldTransactionPrice, " & "@fldTransactionCustomer, " & "@fldExternalSerial" & "); SET IDENTITY_INSERT [TRANSACTION] OFF"
        Using scmInsert As New SqlCommand(SqlInsertCommand, scConnection)
          With scmInsert
            .CommandTimeout = 5
            ' The key is passed without a null check. Identity columns never accept NULL, so a row
            ' whose key is DBNull makes the server reject the insert.
            .Parameters.Add("@fldTransactionID", SqlDbType.BigInt).Value = drRow(FieldNamefldTransactionID)
            .Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCode)
            .Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = drRow(FieldNamefldGradeCode)
            .Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionFresh)
            .Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = drRow(FieldNamefldPackageCode)
            .Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = drRow(FieldNamefldTransactionDateTime)
            .Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = drRow(FieldNamefldTransactionExpiryOffset)
            .Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = drRow(FieldNamefldTransactionExpiryDate)
            .Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = drRow(FieldNamefldTransactionPieces)
            .Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = drRow(FieldNamefldTransactionNetWeight)
            .Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionExport)
            .Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
            .Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionCarton)
            .Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = drRow(FieldNamefldProductEAN)
            .Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = drRow(FieldNamefldTransactionStateID)
            .Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionSold)
            .Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionPC)
            .Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = drRow(FieldNamefldBatchID)
            .Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = drRow(FieldNamefldTrasnactionMark)
            .Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = drRow(FieldNamefldTrasnactionNote)
            .Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionSupplier)
            .Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = drRow(FieldNamefldTransactionTareWeight)
            .Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = drRow(FieldNamefldTransactionPrice)
            .Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionCustomer)
            ' As in Insert, only this column is sent as NVarChar. The remaining text columns go as
            ' VarChar.
            .Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = drRow(FieldNamefldExternalSerial)

            ' As with the other inserts, only an exception signals failure. The number of affected
            ' rows is ignored.
            .ExecuteNonQuery()
          End With
        End Using
      Catch ex As System.Threading.ThreadAbortException
        ' A thread abort is recorded and rethrown unchanged, mirroring the handling in the other
        ' two routines.
        TraceObject.Exception(ex)
        Throw
      Catch ex As Exception
        ' Every other failure is recorded here and then wrapped with the table name, keeping the
        ' original exception as InnerException.
        TraceObject.Exception(ex)
        Throw New ApplicationException("clsDbTRANSACTION.Insert: Error inserting record to table ""TRANSACTION"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

End Class
