' Writes one row into the TRANSACTION table, using a connection and SQL transaction that the
' caller supplies. There are three ways to do it. One takes loose arguments, lets the database
' assign the identity key and returns that key. One takes loose arguments and forces an explicit
' key in under IDENTITY_INSERT. One takes a typed row and writes the generated key back into it.
' Every method builds a parameterized INSERT, gives each column an explicit SqlDbType and runs it
' with a five-second timeout. The auto-key forms then read @@Identity on the same connection and
' transaction. Nothing here opens, commits or rolls back, so the caller decides the transaction's
' outcome.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbTRANSACTION

    ''' <summary>
    ''' Inserts a row and returns the identity value the database assigned to it. Nullable arguments
    ''' and optional strings become SQL NULL when they are Nothing. The three leading code strings
    ''' and the non-nullable values are always sent as given.
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal strfldProductCode As String, ByVal strfldGradeCode As String, ByVal blnfldTransactionFresh As Boolean, ByVal strfldPackageCode As String, ByVal dtfldTransactionDateTime As Date, ByVal intfldTransactionExpiryOffset As Integer, ByVal dtfldTransactionExpiryDate As Date, ByVal intfldTransactionPieces As Nullable(Of Integer), ByVal decfldTransactionNetWeight As Decimal, ByVal blnfldTransactionExport As Boolean, ByVal shtfldOperatorCode As Short, ByVal blnfldTransactionCarton As Boolean, ByVal lngfldProductEAN As Nullable(Of Long), ByVal lngfldTransactionStateID As Nullable(Of Long), ByVal blnfldTransactionSold As Nullable(Of Boolean), ByVal strfldTransactionPC As String, ByVal lngfldBatchID As Nullable(Of Long), ByVal blnfldTrasnactionMark As Nullable(Of Boolean), ByVal strfldTrasnactionNote As String, ByVal strfldTransactionSupplier As String, ByVal decfldTransactionTareWeight As Nullable(Of Decimal), ByVal decfldTransactionPrice As Nullable(Of Decimal), ByVal strfldTransactionCustomer As String, ByVal strfldExternalSerial As String) As Long

        ' The trace object is disposed on every exit from the method, including when one of the
        ' catch blocks rethrows.
        Using trace As New TraceObject()
            Dim strSQLString As String
            ' Stays 0 until the identity read succeeds. Both catch blocks throw, so a caller never
            ' receives this initial 0.
            Dim lngNewAutoKey As Long

            Try
                ' The column list and the VALUES list pair up by position. Adding a column means
                ' changing both lists and adding a matching parameter. fldTransactionID is left
                ' out so the identity column fills it.
                strSQLString = "INSERT INTO [TRANSACTION] ([fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial]) VALUES (@fldProductCode, @fldGradeCode, @fldTransactionFresh, @fldPackageCode, @fldTransactionDateTime, @fldTransactionExpiryOffset, @fldTransactionExpiryDate, @fldTransactionPieces, @fldTransactionNetWeight, @fldTransactionExport, @fldOperatorCode, @fldTransactionCarton, @fldProductEAN, @fldTransactionStateID, @fldTransactionSold, @fldTransactionPC, @fldBatchID, @fldTrasnactionMark, @fldTrasnactionNote, @fldTransactionSupplier, @fldTransactionTareWeight, @fldTransactionPrice, @fldTransactionCustomer, @fldExternalSerial)"

                ' The command joins stTransaction because SqlClient rejects a command on a
                ' connection with a pending transaction unless the command carries that
                ' transaction. The connection must already be open.
                Using cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQLString, scConnection, stTransaction)
                    ' The timeout is in seconds. A statement that runs longer raises a
                    ' SqlException, which is wrapped by the general catch below.
                    cmdToExecute.CommandTimeout = 5

                    ' These string parameters have no Nothing check. SqlClient does not send a
                    ' parameter whose Value is Nothing, so the INSERT would fail for a missing
                    ' parameter. Callers must pass a non-null string. No size is set, so the size
                    ' is taken from the length of the value.
                    cmdToExecute.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                    cmdToExecute.Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = strfldGradeCode
                    cmdToExecute.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = blnfldTransactionFresh
                    cmdToExecute.Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = strfldPackageCode
                    ' SQL datetime covers a narrower range than .NET Date, so a default Date value
                    ' fails at execution. Stored times are rounded to about 3.33 millisecond
                    ' steps.
                    cmdToExecute.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = dtfldTransactionDateTime
                    cmdToExecute.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = intfldTransactionExpiryOffset
                    cmdToExecute.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = dtfldTransactionExpiryDate
                    ' An empty Nullable is sent as DBNull.Value because a Value of Nothing would
                    ' mean the parameter is not supplied at all. For example, Nothing is stored as
                    ' NULL, while a value of 12 is boxed and stored as 12.
                    If intfldTransactionPieces Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = intfldTransactionPieces
                    End If
                    ' Net weight is not nullable, so a number is always sent. Money keeps four
                    ' decimal places.
                    cmdToExecute.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = decfldTransactionNetWeight
                    cmdToExecute.Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = blnfldTransactionExport
                    ' SmallInt matches the Short operator code, so every Short value fits.
                    cmdToExecute.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    cmdToExecute.Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = blnfldTransactionCarton
                    ' The same Nothing-to-DBNull rule applies to each optional value below. Only
                    ' the SqlDbType changes from one block to the next.
                    If lngfldProductEAN Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = lngfldProductEAN
                    End If
                    If lngfldTransactionStateID Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
                    End If
                    If blnfldTransactionSold Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = blnfldTransactionSold
                    End If
                    ' Plain String arguments use the same null check as Nullable ones, so Nothing
                    ' becomes NULL rather than an unsent parameter.
                    If strfldTransactionPC Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = strfldTransactionPC
                    End If
                    If lngfldBatchID Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = lngfldBatchID
                    End If
                    If blnfldTrasnactionMark Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = blnfldTrasnactionMark
                    End If
                    If strfldTrasnactionNote Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = strfldTrasnactionNote
                    End If
                    If strfldTransactionSupplier Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = strfldTransactionSupplier
                    End If
                    ' Tare weight and price use Money like net weight, but unlike net weight they
                    ' may be stored as NULL.
                    If decfldTransactionTareWeight Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = decfldTransactionTareWeight
                    End If
                    If decfldTransactionPrice Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = decfldTransactionPrice
                    End If
                    If strfldTransactionCustomer Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = strfldTransactionCustomer
                    End If
                    ' This is the only string parameter typed NVarChar, so it is sent as Unicode.
                    ' All other string parameters go as VarChar.
                    If strfldExternalSerial Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = strfldExternalSerial
                    End If
                    ' The affected-row count is ignored. Any server error, such as a constraint
                    ' violation, surfaces here as an exception.
                    cmdToExecute.ExecuteNonQuery()
                End Using

                ' This must run right after the INSERT and on the same connection and transaction,
                ' so it is in the same session. @@Identity returns the last identity value
                ' generated in that session, in any scope.
                Using cmdAutoKey As New SqlClient.SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    cmdAutoKey.CommandTimeout = 5
                    ' ExecuteScalar returns @@Identity as a numeric value, which CLng turns into a
                    ' Long. For example, a new key of 1042 comes back as Decimal 1042 and is
                    ' returned as 1042. If no identity was generated, the result is DBNull and
                    ' CLng throws. That exception is then wrapped below.
                    lngNewAutoKey = CLng(cmdAutoKey.ExecuteScalar)
                End Using
            Catch exp As System.Threading.ThreadAbortException
                trace.Exception(exp)
                ' A bare Throw rethrows the same exception with its original stack trace.
                Throw
            Catch exp As Exception
                ' Every other failure is traced first, then replaced by an exception that keeps
                ' the original as its InnerException.
                trace.Exception(exp)
                ' The prefix is shared with the explicit-key overload, so the message alone does
                ' not show which Insert failed.
                Throw New System.ApplicationException("clsDbTRANSACTION.Insert: Error inserting record to table ""TRANSACTION"": " & exp.Message, exp)
            End Try
            ' This line is reached only when both commands succeeded, because every catch path
            ' throws.
            Return lngNewAutoKey
        End Using

    End Function

    ''' <summary>
    ''' Inserts a row with a key chosen by the caller instead of one generated by the database.
    ''' Nothing is returned because the key is already known. Null handling matches the auto-key
    ''' overload.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldTransactionID As Long, ByVal strfldProductCode As String, ByVal strfldGradeCode As String, ByVal blnfldTransactionFresh As Boolean, ByVal strfldPackageCode As String, ByVal dtfldTransactionDateTime As Date, ByVal intfldTransactionExpiryOffset As Integer, ByVal dtfldTransactionExpiryDate As Date, ByVal intfldTransactionPieces As Nullable(Of Integer), ByVal decfldTransactionNetWeight As Decimal, ByVal blnfldTransactionExport As Boolean, ByVal shtfldOperatorCode As Short, ByVal blnfldTransactionCarton As Boolean, ByVal lngfldProductEAN As Nullable(Of Long), ByVal lngfldTransactionStateID As Nullable(Of Long), ByVal blnfldTransactionSold As Nullable(Of Boolean), ByVal strfldTransactionPC As String, ByVal lngfldBatchID As Nullable(Of Long), ByVal blnfldTrasnactionMark As Nullable(Of Boolean), ByVal strfldTrasnactionNote As String, ByVal strfldTransactionSupplier As String, ByVal decfldTransactionTareWeight As Nullable(Of Decimal), ByVal decfldTransactionPrice As Nullable(Of Decimal), ByVal strfldTransactionCustomer As String, ByVal strfldExternalSerial As String)

        Using trace As New TraceObject()
            Dim strSQLString As String

            Try
                ' One batch turns IDENTITY_INSERT on, inserts the row and turns it off, so the
                ' setting is held only around this insert. SQL Server allows only one table per
                ' session to have it on, and the caller needs permission to change the setting. An
                ' explicit key above the current identity value moves the seed up. For example,
                ' with the identity at 500 and a key of 900, the next generated key follows on
                ' from 900. IDENTITY_INSERT itself does not reject a duplicate key.
                strSQLString = "SET IDENTITY_INSERT [TRANSACTION] ON; INSERT INTO [TRANSACTION] ([fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial]) VALUES (@fldTransactionID, @fldProductCode, @fldGradeCode, @fldTransactionFresh, @fldPackageCode, @fldTransactionDateTime, @fldTransactionExpiryOffset, @fldTransactionExpiryDate, @fldTransactionPieces, @fldTransactionNetWeight, @fldTransactionExport, @fldOperatorCode, @fldTransactionCarton, @fldProductEAN, @fldTransactionStateID, @fldTransactionSold, @fldTransactionPC, @fldBatchID, @fldTrasnactionMark, @fldTrasnactionNote, @fldTransactionSupplier, @fldTransactionTareWeight, @fldTransactionPrice, @fldTransactionCustomer, @fldExternalSerial); SET IDENTITY_INSERT [TRANSACTION] OFF"

                Using cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQLString, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 5

                    ' The caller's key is bound as BigInt from the Long argument. It is the only
                    ' parameter the auto-key statements lack.
                    cmdToExecute.Parameters.Add("@fldTransactionID", SqlDbType.BigInt).Value = lngfldTransactionID
                    cmdToExecute.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                    cmdToExecute.Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = strfldGradeCode
                    cmdToExecute.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = blnfldTransactionFresh
                    cmdToExecute.Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = strfldPackageCode
                    cmdToExecute.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = dtfldTransactionDateTime
                    cmdToExecute.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = intfldTransactionExpiryOffset
                    cmdToExecute.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = dtfldTransactionExpiryDate
                    ' Optional values from here on map Nothing to DBNull.Value in the same way as
                    ' the first overload.
                    If intfldTransactionPieces Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = intfldTransactionPieces
                    End If
                    cmdToExecute.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = decfldTransactionNetWeight
                    cmdToExecute.Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = blnfldTransactionExport
                    cmdToExecute.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    cmdToExecute.Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = blnfldTransactionCarton
                    If lngfldProductEAN Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = lngfldProductEAN
                    End If
                    If lngfldTransactionStateID Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
                    End If
                    If blnfldTransactionSold Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = blnfldTransactionSold
                    End If
                    If strfldTransactionPC Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = strfldTransactionPC
                    End If
                    If lngfldBatchID Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = lngfldBatchID
                    End If
                    If blnfldTrasnactionMark Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = blnfldTrasnactionMark
                    End If
                    If strfldTrasnactionNote Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = strfldTrasnactionNote
                    End If
                    If strfldTransactionSupplier Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = strfldTransactionSupplier
                    End If
                    If decfldTransactionTareWeight Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = decfldTransactionTareWeight
                    End If
                    If decfldTransactionPrice Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = decfldTransactionPrice
                    End If
                    If strfldTransactionCustomer Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = strfldTransactionCustomer
                    End If
                    If strfldExternalSerial Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = strfldExternalSerial
                    End If
                    ' No @@Identity read follows because the key was supplied by the caller.
                    cmdToExecute.ExecuteNonQuery()
                End Using

            Catch exp As System.Threading.ThreadAbortException
                trace.Exception(exp)
                Throw
            Catch exp As Exception
                trace.Exception(exp)
                ' This message text is identical to the first overload's.
                Throw New System.ApplicationException("clsDbTRANSACTION.Insert: Error inserting record to table ""TRANSACTION"": " & exp.Message, exp)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Inserts the values held in a typed row and stores the generated key back into that same row.
    ''' The row passed in is therefore both the input and the output.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal drRow As clsDbTRANSACTION.clsDrTRANSACTION)

        Using trace As New TraceObject()
            Dim strSQLString As String

            Try
                ' This is the same statement as the first overload, with fldTransactionID left out
                ' so the identity column assigns it.
                strSQLString = "INSERT INTO [TRANSACTION] ([fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial]) VALUES (@fldProductCode, @fldGradeCode, @fldTransactionFresh, @fldPackageCode, @fldTransactionDateTime, @fldTransactionExpiryOffset, @fldTransactionExpiryDate, @fldTransactionPieces, @fldTransactionNetWeight, @fldTransactionExport, @fldOperatorCode, @fldTransactionCarton, @fldProductEAN, @fldTransactionStateID, @fldTransactionSold, @fldTransactionPC, @fldBatchID, @fldTrasnactionMark, @fldTrasnactionNote, @fldTransactionSupplier, @fldTransactionTareWeight, @fldTransactionPrice, @fldTransactionCustomer, @fldExternalSerial)"

                Using cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQLString, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 5

                    ' Values go into the parameters exactly as the row's indexer returns them,
                    ' with no Nothing checks. A field meant to be NULL has to come back as
                    ' DBNull.Value. Each value must also convert to the SqlDbType given, or
                    ' execution fails.
                    cmdToExecute.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCode)
                    cmdToExecute.Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = drRow(FieldNamefldGradeCode)
                    cmdToExecute.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionFresh)
                    cmdToExecute.Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = drRow(FieldNamefldPackageCode)
                    cmdToExecute.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = drRow(FieldNamefldTransactionDateTime)
                    cmdToExecute.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = drRow(FieldNamefldTransactionExpiryOffset)
                    cmdToExecute.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = drRow(FieldNamefldTransactionExpiryDate)
                    cmdToExecute.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = drRow(FieldNamefldTransactionPieces)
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
                    cmdToExecute.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = drRow(FieldNamefldTransactionTareWeight)
                    cmdToExecute.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = drRow(FieldNamefldTransactionPrice)
                    cmdToExecute.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionCustomer)
                    ' As in the other overloads, only the external serial is sent as NVarChar.
                    cmdToExecute.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = drRow(FieldNamefldExternalSerial)
                    ' As above, the row count is ignored and server errors surface as exceptions
                    ' that are wrapped below.
                    cmdToExecute.ExecuteNonQuery()
                End Using

                ' This must follow the INSERT on the same connection and transaction so that
                ' @@Identity reflects this session's insert.
                Using cmdAutoKey As New SqlClient.SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    cmdAutoKey.CommandTimeout = 5
                    ' The scalar is written into the row without CLng. Unlike in the first
                    ' overload, any conversion is left to the row's setter. A DBNull result would
                    ' be stored as it is rather than throwing here.
                    drRow(FieldNamefldTransactionID) = cmdAutoKey.ExecuteScalar
                End Using
            Catch exp As System.Threading.ThreadAbortException
                trace.Exception(exp)
                Throw
            Catch exp As Exception
                trace.Exception(exp)
                ' The message names InsertAutoKeys, so failures from this method can be told apart
                ' from the two Insert overloads.
                Throw New System.ApplicationException("clsDbTRANSACTION.InsertAutoKeys: Error inserting record to table ""TRANSACTION"": " & exp.Message, exp)
            End Try
        End Using

    End Sub

End Class
