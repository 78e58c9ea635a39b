' Writes rows into the SubOperation table in SQL Server using parameterised INSERT statements. The
' two Insert overloads take each column as a separate argument and turn Nothing into SQL NULL. The
' two row-based methods read the same columns from a clsDrSubOperation, looking them up by the
' FieldName constants. The variants that omit fldSubOperationID let the server assign the key and
' read it back with SELECT @@Identity on the same connection, then either return it or store it in
' the row; the manual variants send the key themselves. Each method opens its own connection from
' g_strConnectionString, runs inside a modPerformance trace object that is told of any exception,
' and wraps every failure except a thread abort in ApplicationException.
Option Strict On
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSubOperation

    ''' <summary>
    ''' Each SubOperation column has two constants: a FieldName holding its exact column name and a
    ''' FieldType holding the SqlDbType its parameter is bound with. The row-based inserts index
    ''' clsDrSubOperation with the FieldName values, so renaming a column means changing the
    ''' constant, the SQL text and the parameter name together.
    ''' </summary>
    Public Const FieldNamefldSubOperationID As String = "fldSubOperationID"
    Public Const FieldTypefldSubOperationID As SqlDbType = SqlDbType.BigInt
    Public Const FieldNamefldSubOperationDate As String = "fldSubOperationDate"
    Public Const FieldTypefldSubOperationDate As SqlDbType = SqlDbType.DateTime
    Public Const FieldNamefldSubOperationWeight As String = "fldSubOperationWeight"
    ''' <summary>
    ''' Money keeps four decimal places, so the Decimal weight passed in is held at that scale by
    ''' the server.
    ''' </summary>
    Public Const FieldTypefldSubOperationWeight As SqlDbType = SqlDbType.Money
    Public Const FieldNamefldOperatorCode As String = "fldOperatorCode"
    ''' <summary>
    ''' SmallInt is bound from a Short operator code, so its range is -32768 to 32767.
    ''' </summary>
    Public Const FieldTypefldOperatorCode As SqlDbType = SqlDbType.SmallInt
    Public Const FieldNamefldProductTypeID As String = "fldProductTypeID"
    Public Const FieldTypefldProductTypeID As SqlDbType = SqlDbType.Int
    Public Const FieldNamefldSubOperationTransactionID As String = "fldSubOperationTransactionID"
    Public Const FieldTypefldSubOperationTransactionID As SqlDbType = SqlDbType.BigInt
    Public Const FieldNamefldSubOperationKillNumber As String = "fldSubOperationKillNumber"
    Public Const FieldTypefldSubOperationKillNumber As SqlDbType = SqlDbType.BigInt
    Public Const FieldNamefldSubOperationProductEAN As String = "fldSubOperationProductEAN"
    Public Const FieldTypefldSubOperationProductEAN As SqlDbType = SqlDbType.BigInt
    Public Const FieldNamefldSubOperationProcessed As String = "fldSubOperationProcessed"
    ''' <summary>
    ''' Processed and Exported are Bit columns bound from Boolean?, so each can be true, false or
    ''' NULL.
    ''' </summary>
    Public Const FieldTypefldSubOperationProcessed As SqlDbType = SqlDbType.Bit
    Public Const FieldNamefldSubOperationCount As String = "fldSubOperationCount"
    Public Const FieldTypefldSubOperationCount As SqlDbType = SqlDbType.Int
    Public Const FieldNamefldSubOperationExported As String = "fldSubOperationExported"
    Public Const FieldTypefldSubOperationExported As SqlDbType = SqlDbType.Bit
    Public Const FieldNamefldSubOperationProductCode As String = "fldSubOperationProductCode"
    ''' <summary>
    ''' The product code is VarChar, a non-Unicode type, while the machine name and notes below are
    ''' NVarChar and keep full Unicode text.
    ''' </summary>
    Public Const FieldTypefldSubOperationProductCode As SqlDbType = SqlDbType.VarChar
    ''' <summary>
    ''' These last two column names have no fld prefix, and the constants, SQL text and parameter
    ''' names all use them exactly as written.
    ''' </summary>
    Public Const FieldNameSubOperationMachineName As String = "SubOperationMachineName"
    Public Const FieldTypeSubOperationMachineName As SqlDbType = SqlDbType.NVarChar
    Public Const FieldNameSubOperationNotes As String = "SubOperationNotes"
    Public Const FieldTypeSubOperationNotes As SqlDbType = SqlDbType.NVarChar

    ''' <summary>
    ''' Inserts one row from individual values and returns the key the server generated for it. The
    ''' first four arguments cannot be Nothing and are always sent as values; any nullable or string
    ''' argument that is Nothing becomes SQL NULL. For example, passing Nothing for
    ''' lngfldSubOperationKillNumber and "" for strSubOperationNotes stores a NULL kill number but
    ''' an empty-string note.
    ''' </summary>
    Friend Shared Function Insert( _
      ByVal dtfldSubOperationDate As Date, _
      ByVal decfldSubOperationWeight As Decimal, _
      ByVal shtfldOperatorCode As Short, _
      ByVal intfldProductTypeID As Integer, _
      ByVal lngfldSubOperationTransactionID As Long?, _
      ByVal lngfldSubOperationKillNumber As Long?, _
      ByVal lngfldSubOperationProductEAN As Long?, _
      ByVal blnfldSubOperationProcessed As Boolean?, _
      ByVal intfldSubOperationCount As Integer?, _
      ByVal blnfldSubOperationExported As Boolean?, _
      ByVal strfldSubOperationProductCode As String, _
        ByVal strSubOperationMachineName As String, _
            ByVal strSubOperationNotes As String) As Long

        ' The trace object spans the whole call, including the return, and Using disposes it even
        ' when an exception escapes; both catch blocks report the exception to it before
        ' rethrowing.
        Using t As New modPerformance.TraceObject()
            ' Stays 0 until the identity read succeeds; on any failure the method throws instead
            ' of returning it.
            Dim lngNewID As Long

            Try
                ' fldSubOperationID is left out of the column list so the server assigns it. The
                ' thirteen columns here match the thirteen parameters bound below, which are
                ' matched by name, not by position.
                Dim strSQL As String = _
                "INSERT INTO [SubOperation] " & _
                "([fldSubOperationDate], " & _
                "[fldSubOperationWeight], " & _
                "[fldOperatorCode], " & _
                "[fldProductTypeID], " & _
                "[fldSubOperationTransactionID], " & _
                "[fldSubOperationKillNumber], " & _
                "[fldSubOperationProductEAN], " & _
                "[fldSubOperationProcessed], " & _
                "[fldSubOperationCount], " & _
                "[fldSubOperationExported], " & _
                "[fldSubOperationProductCode], " & _
                "[SubOperationMachineName], " & _
                "[SubOperationNotes]) " & _
                "VALUES (" & _
                "@fldSubOperationDate, " & _
                "@fldSubOperationWeight, " & _
                "@fldOperatorCode, " & _
                "@fldProductTypeID, " & _
                "@fldSubOperationTransactionID, " & _
                "@fldSubOperationKillNumber, " & _
                "@fldSubOperationProductEAN, " & _
                "@fldSubOperationProcessed, " & _
                "@fldSubOperationCount, " & _
                "@fldSubOperationExported, " & _
                "@fldSubOperationProductCode, " & _
                "@SubOperationMachineName, " & _
                "@SubOperationNotes" & _
                ")"

                ' A fresh connection is opened for this call. The insert and the identity query
                ' below must share it, because @@Identity reports the last identity value
                ' generated in the current session.
                Using cnn As New SqlConnection(g_strConnectionString)
                    cnn.Open()
                    Using cmd As New SqlCommand(strSQL, cnn)
                        ' The 60-second limit applies per command, so the insert and the identity
                        ' query each get their own timeout.
                        cmd.CommandTimeout = 60
                        ' The DateTime SQL type has a narrower range than .NET Date, so an unset
                        ' Date (its default minimum) fails with an overflow when the command
                        ' executes.
                        cmd.Parameters.Add("@fldSubOperationDate", SqlDbType.DateTime).Value = dtfldSubOperationDate
                        cmd.Parameters.Add("@fldSubOperationWeight", SqlDbType.Money).Value = decfldSubOperationWeight
                        cmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                        cmd.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
                        ' A Nullable that Is Nothing has no value, and SqlParameter needs
                        ' DBNull.Value to send NULL. The same pattern repeats for every optional
                        ' argument below.
                        If lngfldSubOperationTransactionID Is Nothing Then
                            cmd.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            ' A Long? that has a value is boxed as its underlying Long, so the
                            ' parameter receives a plain number such as 4711.
                            cmd.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = lngfldSubOperationTransactionID
                        End If
                        If lngfldSubOperationKillNumber Is Nothing Then
                            cmd.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = lngfldSubOperationKillNumber
                        End If
                        If lngfldSubOperationProductEAN Is Nothing Then
                            cmd.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = lngfldSubOperationProductEAN
                        End If
                        ' When a value is present, Bit is sent as 1 for True and 0 for False.
                        If blnfldSubOperationProcessed Is Nothing Then
                            cmd.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = blnfldSubOperationProcessed
                        End If
                        If intfldSubOperationCount Is Nothing Then
                            cmd.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = intfldSubOperationCount
                        End If
                        If blnfldSubOperationExported Is Nothing Then
                            cmd.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = blnfldSubOperationExported
                        End If
                        ' For strings, only Nothing becomes NULL; an empty string is sent as an
                        ' empty VarChar value. No parameter sizes are set, so SqlClient infers
                        ' them from each value.
                        If strfldSubOperationProductCode Is Nothing Then
                            cmd.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar).Value = strfldSubOperationProductCode
                        End If
                        If strSubOperationMachineName Is Nothing Then
                            cmd.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar).Value = strSubOperationMachineName
                        End If
                        If strSubOperationNotes Is Nothing Then
                            cmd.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar).Value = strSubOperationNotes
                        End If
                        ' Runs the insert. A server error, such as a constraint or conversion
                        ' failure, raises a SqlException that the general catch wraps.
                        cmd.ExecuteNonQuery()
                    End Using

                    ' Must run after ExecuteNonQuery, on the same connection, and before it
                    ' closes; otherwise it would not see this insert's identity value.
                    Using cmd As New SqlCommand("SELECT @@Identity", cnn)
                        cmd.CommandTimeout = 60
                        ' @@Identity comes back as a numeric value boxed as Decimal, and CLng
                        ' narrows it to Long. If the session produced no identity, the scalar is
                        ' DBNull, the conversion throws, and the general catch handles it.
                        lngNewID = CLng(cmd.ExecuteScalar())
                    End Using
                    ' This explicit close runs only on the success path; if an exception is thrown
                    ' earlier, the Using block still disposes and closes the connection.
                    cnn.Close()
                End Using

            Catch exp As Threading.ThreadAbortException
                ' ThreadAbortException is caught ahead of the general handler so it is logged and
                ' rethrown with its original type and stack instead of being wrapped.
                t.Exception(exp)
                Throw
            Catch exp As Exception
                t.Exception(exp)
                ' Any other failure is wrapped in an ApplicationException whose message names the
                ' method and table and appends the original message; the original exception stays
                ' reachable through InnerException.
                Throw New ApplicationException("clsDbSubOperation.Insert: Error inserting record to table ""SubOperation"": " & exp.Message, exp)
            End Try
            Return lngNewID
        End Using
    End Function

    ''' <summary>
    ''' Performs the same insert as the overload above, but the caller supplies fldSubOperationID,
    ''' so nothing is read back and nothing is returned. If fldSubOperationID is an identity column,
    ''' SQL Server accepts an explicit value only while IDENTITY_INSERT is on for the table.
    ''' </summary>
    Friend Shared Sub Insert( _
      ByVal lngfldSubOperationID As Long, _
      ByVal dtfldSubOperationDate As Date, _
      ByVal decfldSubOperationWeight As Decimal, _
      ByVal shtfldOperatorCode As Short, _
      ByVal intfldProductTypeID As Integer, _
      ByVal lngfldSubOperationTransactionID As Long?, _
      ByVal lngfldSubOperationKillNumber As Long?, _
      ByVal lngfldSubOperationProductEAN As Long?, _
      ByVal blnfldSubOperationProcessed As Boolean?, _
      ByVal intfldSubOperationCount As Integer?, _
      ByVal blnfldSubOperationExported As Boolean?, _
      ByVal strfldSubOperationProductCode As String, _
        ByVal strSubOperationMachineName As String, _
           ByVal strSubOperationNotes As String)

        Using t As New modPerformance.TraceObject()
            Try
                ' Fourteen columns, with the key first, each paired with a parameter of the same
                ' name.
                Dim strSQL As String = _
                    "INSERT INTO [SubOperation] " & _
                    "([fldSubOperationID], " & _
                    "[fldSubOperationDate], " & _
                    "[fldSubOperationWeight], " & _
                    "[fldOperatorCode], " & _
                    "[fldProductTypeID], " & _
                    "[fldSubOperationTransactionID], " & _
                    "[fldSubOperationKillNumber], " & _
                    "[fldSubOperationProductEAN], " & _
                    "[fldSubOperationProcessed], " & _
                    "[fldSubOperationCount], " & _
                    "[fldSubOperationExported], " & _
                    "[fldSubOperationProductCode], " & _
                      "[SubOperationMachineName], " & _
                           "[SubOperationNotes]" & _
                    ") VALUES (" & _
                    "@fldSubOperationID, " & _
                    "@fldSubOperationDate, " & _
                    "@fldSubOperationWeight, " & _
                    "@fldOperatorCode, " & _
                    "@fldProductTypeID, " & _
                    "@fldSubOperationTransactionID, " & _
                    "@fldSubOperationKillNumber, " & _
                    "@fldSubOperationProductEAN, " & _
                    "@fldSubOperationProcessed, " & _
                    "@fldSubOperationCount, " & _
                    "@fldSubOperationExported, " & _
                    "@fldSubOperationProductCode, " & _
                        "@SubOperationMachineName, " & _
                           "@SubOperationNotes" & _
                    ")"
                Using cnn As New SqlConnection(g_strConnectionString)
                    cnn.Open()
                    Using cmd As New SqlCommand(strSQL, cnn)
                        cmd.CommandTimeout = 60
                        ' The key is bound as a plain Long with no NULL path, so every row written
                        ' here carries the caller's ID. If that value is already present under a
                        ' unique key, the server rejects the row and the caller gets the wrapped
                        ' ApplicationException.
                        cmd.Parameters.Add("@fldSubOperationID", SqlDbType.BigInt).Value = lngfldSubOperationID
                        cmd.Parameters.Add("@fldSubOperationDate", SqlDbType.DateTime).Value = dtfldSubOperationDate
                        cmd.Parameters.Add("@fldSubOperationWeight", SqlDbType.Money).Value = decfldSubOperationWeight
                        cmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                        cmd.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
                        ' Optional arguments follow the same Nothing-to-DBNull rule as the
                        ' overload that returns the generated key.
                        If lngfldSubOperationTransactionID Is Nothing Then
                            cmd.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = lngfldSubOperationTransactionID
                        End If
                        If lngfldSubOperationKillNumber Is Nothing Then
                            cmd.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = lngfldSubOperationKillNumber
                        End If
                        If lngfldSubOperationProductEAN Is Nothing Then
                            cmd.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = lngfldSubOperationProductEAN
                        End If
                        If blnfldSubOperationProcessed Is Nothing Then
                            cmd.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = blnfldSubOperationProcessed
                        End If
                        If intfldSubOperationCount Is Nothing Then
                            cmd.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = intfldSubOperationCount
                        End If
                        If blnfldSubOperationExported Is Nothing Then
                            cmd.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = blnfldSubOperationExported
                        End If
                        If strfldSubOperationProductCode Is Nothing Then
                            cmd.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar).Value = strfldSubOperationProductCode
                        End If
                        If strSubOperationMachineName Is Nothing Then
                            cmd.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar).Value = strSubOperationMachineName
                        End If
                        If strSubOperationNotes Is Nothing Then
                            cmd.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar).Value = strSubOperationNotes
                        End If
                        ' No identity query follows, since the caller already knows the key it
                        ' passed.
                        cmd.ExecuteNonQuery()
                    End Using
                    cnn.Close()
                End Using
            Catch exp As Threading.ThreadAbortException
                t.Exception(exp)
                Throw
            Catch exp As Exception
                t.Exception(exp)
                ' Both overloads use the same message text naming Insert, so only the stack trace
                ' shows which overload failed.
                Throw New ApplicationException("clsDbSubOperation.Insert: Error inserting record to table ""SubOperation"": " & exp.Message, exp)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts the row's values and writes the server-generated key back into the row's
    ''' fldSubOperationID column instead of returning it, so the caller reads the new ID from drRow
    ''' after the call. Values are read through the row's default indexer using the FieldName
    ''' constants.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(drRow As clsDrSubOperation)
        Using t As New modPerformance.TraceObject()
            Try
                ' This is the same thirteen-column statement as the first Insert; keep the two in
                ' step when the table changes.
                Dim strSQL As String = _
                "INSERT INTO [SubOperation] " & _
                "([fldSubOperationDate], " & _
                "[fldSubOperationWeight], " & _
                "[fldOperatorCode], " & _
                "[fldProductTypeID], " & _
                "[fldSubOperationTransactionID], " & _
                "[fldSubOperationKillNumber], " & _
                "[fldSubOperationProductEAN], " & _
                "[fldSubOperationProcessed], " & _
                "[fldSubOperationCount], " & _
                "[fldSubOperationExported], " & _
                "[fldSubOperationProductCode], " & _
                "[SubOperationMachineName], " & _
                "[SubOperationNotes]) " & _
                "VALUES (" & _
                "@fldSubOperationDate, " & _
                "@fldSubOperationWeight, " & _
                "@fldOperatorCode, " & _
                "@fldProductTypeID, " & _
                "@fldSubOperationTransactionID, " & _
                "@fldSubOperationKillNumber, " & _
                "@fldSubOperationProductEAN, " & _
                "@fldSubOperationProcessed, " & _
                "@fldSubOperationCount, " & _
                "@fldSubOperationExported, " & _
                "@fldSubOperationProductCode, " & _
                "@SubOperationMachineName, " & _
                "@SubOperationNotes" & _
                ")"
                Using cnn As New SqlConnection(g_strConnectionString)
                    cnn.Open()
                    Using cmd As New SqlCommand(strSQL, cnn)
                        cmd.CommandTimeout = 60
                        ' No conversion happens here: whatever object the row's indexer returns,
                        ' DBNull included, becomes the parameter value, and the declared SqlDbType
                        ' governs how it is sent.
                        cmd.Parameters.Add("@fldSubOperationDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSubOperationDate)
                        cmd.Parameters.Add("@fldSubOperationWeight", SqlDbType.Money).Value = drRow(FieldNamefldSubOperationWeight)
                        cmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                        cmd.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeID)
                        cmd.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationTransactionID)
                        cmd.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationKillNumber)
                        cmd.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationProductEAN)
                        cmd.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = drRow(FieldNamefldSubOperationProcessed)
                        cmd.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = drRow(FieldNamefldSubOperationCount)
                        cmd.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = drRow(FieldNamefldSubOperationExported)
                        cmd.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldSubOperationProductCode)
                        cmd.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar).Value = drRow(FieldNameSubOperationMachineName)
                        cmd.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar).Value = drRow(FieldNameSubOperationNotes)
                        cmd.ExecuteNonQuery()
                    End Using

                    ' The same-connection rule from Insert applies. The result is assigned to the
                    ' row as the boxed object ExecuteScalar returns, without the CLng used in
                    ' Insert.
                    Using cmd As New SqlCommand("SELECT @@Identity", cnn)
                        cmd.CommandTimeout = 60
                        drRow(FieldNamefldSubOperationID) = cmd.ExecuteScalar()
                    End Using
                    cnn.Close()
                End Using
            Catch exp As Threading.ThreadAbortException
                t.Exception(exp)
                Throw
            Catch exp As Exception
                t.Exception(exp)
                Throw New ApplicationException("clsDbSubOperation.InsertAutoKeys: Error inserting record to table ""SubOperation"": " & exp.Message, exp)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts the row together with its own fldSubOperationID, for rows whose key is already set;
    ''' the key is not read back.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(drRow As clsDrSubOperation)
        Using t As New modPerformance.TraceObject()
            Try
                Dim strSQL As String = _
                "INSERT INTO [SubOperation] " & _
                    "([fldSubOperationID], " & _
                    "[fldSubOperationDate], " & _
                    "[fldSubOperationWeight], " & _
                    "[fldOperatorCode], " & _
                    "[fldProductTypeID], " & _
                    "[fldSubOperationTransactionID], " & _
                    "[fldSubOperationKillNumber], " & _
                    "[fldSubOperationProductEAN], " & _
                    "[fldSubOperationProcessed], " & _
                    "[fldSubOperationCount], " & _
                    "[fldSubOperationExported], " & _
                    "[fldSubOperationProductCode], " & _
                      "[SubOperationMachineName], " & _
                           "[SubOperationNotes]" & _
                    ") VALUES (" & _
                    "@fldSubOperationID, " & _
                    "@fldSubOperationDate, " & _
                    "@fldSubOperationWeight, " & _
                    "@fldOperatorCode, " & _
                    "@fldProductTypeID, " & _
                    "@fldSubOperationTransactionID, " & _
                    "@fldSubOperationKillNumber, " & _
                    "@fldSubOperationProductEAN, " & _
                    "@fldSubOperationProcessed, " & _
                    "@fldSubOperationCount, " & _
                    "@fldSubOperationExported, " & _
                    "@fldSubOperationProductCode, " & _
                              "@SubOperationMachineName, " & _
                           "@SubOperationNotes" & _
                    ")"
                Using cnn As New SqlConnection(g_strConnectionString)
                    cnn.Open()
                    Using cmd As New SqlCommand(strSQL, cnn)
                        cmd.CommandTimeout = 60
                        ' The key is read from the row like every other column, so the row must
                        ' hold the intended ID before the call; if it holds DBNull, NULL is sent
                        ' for the key column.
                        cmd.Parameters.Add("@fldSubOperationID", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationID)
                        cmd.Parameters.Add("@fldSubOperationDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSubOperationDate)
                        cmd.Parameters.Add("@fldSubOperationWeight", SqlDbType.Money).Value = drRow(FieldNamefldSubOperationWeight)
                        cmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                        cmd.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeID)
                        cmd.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationTransactionID)
                        cmd.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationKillNumber)
                        cmd.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt).Value = drRow(FieldNamefldSubOperationProductEAN)
                        cmd.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit).Value = drRow(FieldNamefldSubOperationProcessed)
                        cmd.Parameters.Add("@fldSubOperationCount", SqlDbType.Int).Value = drRow(FieldNamefldSubOperationCount)
                        cmd.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit).Value = drRow(FieldNamefldSubOperationExported)
                        cmd.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldSubOperationProductCode)
                        cmd.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar).Value = drRow(FieldNameSubOperationMachineName)
                        cmd.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar).Value = drRow(FieldNameSubOperationNotes)
                        ' This single statement has no identity read, so nothing in this method
                        ' writes to drRow.
                        cmd.ExecuteNonQuery()
                    End Using
                    cnn.Close()
                End Using
            Catch exp As Threading.ThreadAbortException
                t.Exception(exp)
                Throw
            Catch exp As Exception
                t.Exception(exp)
                Throw New ApplicationException("clsDbSubOperation.Insert: Error inserting record to table ""SubOperation"": " & exp.Message, exp)
            End Try
        End Using
    End Sub
End Class
