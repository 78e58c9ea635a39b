' Writes one row to the TRANSACTION table with parameterised SQL, in two overloads: the function
' lets the database generate the identity and reads it back, and the sub inserts a caller-chosen
' identity under IDENTITY_INSERT. Both open their own connection from g_strConnectionString and
' bind every column with a fixed SqlDbType. Both turn Nothing in nullable or later string
' arguments into DBNull. On failure both report the exception to a TraceObject and rethrow it
' wrapped in an ApplicationException. The public constants list each column's SqlDbType, but the
' inserts pass the same types as literals, so a column type change must be made in both places. No
' state is shared between calls apart from the connection string.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbTRANSACTION


    ''' <summary>
    ''' Each constant's trailing comment gives the declared server type and length, which SqlDbType
    ''' alone does not carry. The parameters below are added without a size, so SqlClient sizes them
    ''' from the value, and an over-long string is not caught here; the server's error reaches the
    ''' catch block and is wrapped.
    ''' </summary>
    Public Const FieldTypefldTransactionID As SqlDbType = SqlDbType.BigInt '[bigint]

    Public Const FieldTypefldProductCode As SqlDbType = SqlDbType.VarChar '[varchar] (32)

    Public Const FieldTypefldGradeCode As SqlDbType = SqlDbType.VarChar '[varchar] (32)

    Public Const FieldTypefldTransactionFresh As SqlDbType = SqlDbType.Bit '[bit]

    ''' <summary>
    ''' Unlike the other code columns at 32 characters, this column is declared with length 5.
    ''' </summary>
    Public Const FieldTypefldPackageCode As SqlDbType = SqlDbType.VarChar '[varchar] (5)

    Public Const FieldTypefldTransactionDateTime As SqlDbType = SqlDbType.DateTime '[datetime]

    Public Const FieldTypefldTransactionExpiryOffset As SqlDbType = SqlDbType.Int '[int]

    Public Const FieldTypefldTransactionExpiryDate As SqlDbType = SqlDbType.DateTime '[datetime]

    Public Const FieldTypefldTransactionPieces As SqlDbType = SqlDbType.Int '[int]

    ''' <summary>
    ''' Money is a fixed-point type with four decimal places, which is why the weight and price
    ''' arguments are Decimal rather than Double.
    ''' </summary>
    Public Const FieldTypefldTransactionNetWeight As SqlDbType = SqlDbType.Money '[money]

    Public Const FieldTypefldTransactionExport As SqlDbType = SqlDbType.Bit '[bit]

    ''' <summary>
    ''' SmallInt spans -32768 to 32767, the same range as VB Short, so any Short operator code fits
    ''' without conversion.
    ''' </summary>
    Public Const FieldTypefldOperatorCode As SqlDbType = SqlDbType.SmallInt '[smallint]

    Public Const FieldTypefldTransactionCarton As SqlDbType = SqlDbType.Bit '[bit]

    ''' <summary>
    ''' BigInt matches the range of VB Long, so Long? arguments bind to it directly.
    ''' </summary>
    Public Const FieldTypefldProductEAN As SqlDbType = SqlDbType.BigInt '[bigint]

    Public Const FieldTypefldTransactionStateID As SqlDbType = SqlDbType.BigInt '[bigint]

    Public Const FieldTypefldTransactionSold As SqlDbType = SqlDbType.Bit '[bit]

    Public Const FieldTypefldTransactionPC As SqlDbType = SqlDbType.VarChar '[varchar] (32)

    Public Const FieldTypefldBatchID As SqlDbType = SqlDbType.BigInt '[bigint]

    ''' <summary>
    ''' This name is spelled as it stands in the column, the parameter and the SQL text, and all of
    ''' them must match exactly for the insert to bind.
    ''' </summary>
    Public Const FieldTypefldTrasnactionMark As SqlDbType = SqlDbType.Bit '[bit]

    Public Const FieldTypefldTrasnactionNote As SqlDbType = SqlDbType.VarChar '[varchar] (32)

    Public Const FieldTypefldTransactionSupplier As SqlDbType = SqlDbType.VarChar '[varchar] (32)

    Public Const FieldTypefldTransactionTareWeight As SqlDbType = SqlDbType.Money '[money]

    Public Const FieldTypefldTransactionPrice As SqlDbType = SqlDbType.Money '[money]

    Public Const FieldTypefldTransactionCustomer As SqlDbType = SqlDbType.VarChar '[varchar] (32)

    ''' <summary>
    ''' This is the only Unicode column, and both inserts bind its parameter as NVarChar to match
    ''' it. Every other text column is bound as VarChar.
    ''' </summary>
    Public Const FieldTypefldExternalSerial As SqlDbType = SqlDbType.NVarChar '[nvarchar] (32)

    ''' <summary>
    ''' Returns the new row's identity. Non-nullable value arguments are always written as given, so
    ''' False, 0 and DateTime values are stored, never NULL. Product, grade and package codes are
    ''' not mapped to DBNull like the later strings, so callers must pass a value for them. An empty
    ''' string is not Nothing and is stored as an empty string.
    ''' </summary>
    Friend Shared Function Insert(ByVal strfldProductCode As String, ByVal strfldGradeCode As String, ByVal blnfldTransactionFresh As Boolean, ByVal strfldPackageCode As String, ByVal dtfldTransactionDateTime As DateTime, ByVal intfldTransactionExpiryOffset As Integer, ByVal dtfldTransactionExpiryDate As DateTime, ByVal intfldTransactionPieces As Integer?, ByVal decfldTransactionNetWeight As Decimal, ByVal blnfldTransactionExport As Boolean, ByVal shtfldOperatorCode As Short, ByVal blnfldTransactionCarton As Boolean, ByVal lngfldProductEAN As Long?, ByVal lngfldTransactionStateID As Long?, ByVal blnfldTransactionSold As Boolean?, ByVal strfldTransactionPC As String, ByVal lngfldBatchID As Long?, ByVal blnfldTrasnactionMark As Boolean?, ByVal strfldTrasnactionNote As String, ByVal strfldTransactionSupplier As String, ByVal decfldTransactionTareWeight As Decimal?, ByVal decfldTransactionPrice As Decimal?, ByVal strfldTransactionCustomer As String, ByVal strfldExternalSerial As String) As Long

        ' The tracer wraps the whole call and receives any exception before it propagates.
        Using tm As New TraceObject

            ' This is declared outside the Try so the Return after End Try can read it. Every
            ' failure path rethrows, so the Return is reached only after the identity has been
            ' read.
            Dim lngNewID As Long

            Try
                ' fldTransactionID is left out so the server generates it. The column list and the
                ' VALUES list are in the same order. Adding a column means editing both lists and
                ' adding a matching parameter.
                Dim strInsertSQL As String = "INSERT INTO [TRANSACTION] ([fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial]) VALUES (@fldProductCode, @fldGradeCode, @fldTransactionFresh, @fldPackageCode, @fldTransactionDateTime, @fldTransactionExpiryOffset, @fldTransactionExpiryDate, @fldTransactionPieces, @fldTransactionNetWeight, @fldTransactionExport, @fldOperatorCode, @fldTransactionCarton, @fldProductEAN, @fldTransactionStateID, @fldTransactionSold, @fldTransactionPC, @fldBatchID, @fldTrasnactionMark, @fldTrasnactionNote, @fldTransactionSupplier, @fldTransactionTareWeight, @fldTransactionPrice, @fldTransactionCustomer, @fldExternalSerial)"

                ' Each call gets a fresh connection. The Using block disposes it even when an
                ' exception leaves early.
                Using conERP As New SqlConnection(g_strConnectionString)
                    conERP.Open()
                    Using comERP As New SqlCommand(strInsertSQL, conERP)
                        ' Five seconds is the limit for this statement. A timeout raises a
                        ' SqlException, which the general catch below wraps.
                        comERP.CommandTimeout = 5
                        comERP.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                        comERP.Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = strfldGradeCode
                        comERP.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = blnfldTransactionFresh
                        comERP.Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = strfldPackageCode
                        comERP.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = dtfldTransactionDateTime
                        comERP.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = intfldTransactionExpiryOffset
                        comERP.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = dtfldTransactionExpiryDate
                        ' Nullable arguments follow one pattern: Nothing becomes DBNull.Value, so
                        ' the column is NULL, and any other value is stored as is. For example,
                        ' Nothing stores NULL while 0 stores 0.
                        If intfldTransactionPieces Is Nothing Then
                            comERP.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = intfldTransactionPieces
                        End If
                        ' Net weight has no Nothing case and is always written.
                        comERP.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = decfldTransactionNetWeight
                        comERP.Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = blnfldTransactionExport
                        comERP.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                        comERP.Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = blnfldTransactionCarton
                        If lngfldProductEAN Is Nothing Then
                            comERP.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = lngfldProductEAN
                        End If
                        If lngfldTransactionStateID Is Nothing Then
                            comERP.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
                        End If
                        If blnfldTransactionSold Is Nothing Then
                            comERP.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = blnfldTransactionSold
                        End If
                        ' String arguments are checked against Nothing only. Passing "" stores an
                        ' empty string, not NULL.
                        If strfldTransactionPC Is Nothing Then
                            comERP.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = strfldTransactionPC
                        End If
                        If lngfldBatchID Is Nothing Then
                            comERP.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = lngfldBatchID
                        End If
                        If blnfldTrasnactionMark Is Nothing Then
                            comERP.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = blnfldTrasnactionMark
                        End If
                        If strfldTrasnactionNote Is Nothing Then
                            comERP.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = strfldTrasnactionNote
                        End If
                        If strfldTransactionSupplier Is Nothing Then
                            comERP.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = strfldTransactionSupplier
                        End If
                        If decfldTransactionTareWeight Is Nothing Then
                            comERP.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = decfldTransactionTareWeight
                        End If
                        If decfldTransactionPrice Is Nothing Then
                            comERP.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = decfldTransactionPrice
                        End If
                        If strfldTransactionCustomer Is Nothing Then
                            comERP.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = strfldTransactionCustomer
                        End If
                        ' The NVarChar parameter keeps Unicode characters in the external serial
                        ' intact on the way to the nvarchar column.
                        If strfldExternalSerial Is Nothing Then
                            comERP.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = strfldExternalSerial
                        End If
                        ' The affected-row count is not checked. Success means no exception was
                        ' raised.
                        comERP.ExecuteNonQuery()
                    End Using

                    ' This must run on the same still-open connection as the insert, because
                    ' @@Identity is per session. It returns the last identity generated in that
                    ' session in any scope, including one generated by a trigger fired by the
                    ' insert.
                    Using comIdentity As New SqlCommand("SELECT @@Identity", conERP)
                        comIdentity.CommandTimeout = 5
                        ' The scalar comes back as a boxed numeric value, and CLng converts it to
                        ' the Long that the function returns.
                        lngNewID = CLng(comIdentity.ExecuteScalar())
                    End Using

                    ' The connection is closed only once the identity has been read. Closing
                    ' earlier would end the session that @@Identity depends on.
                    conERP.Close()
                End Using

            Catch exThread As Threading.ThreadAbortException
                ' This clause comes before the general Exception clause so a thread abort is
                ' traced and rethrown unchanged instead of being wrapped. If the clauses were
                ' swapped, the general one would catch it first.
                tm.Exception(exThread)
                Throw

            Catch ex As Exception
                tm.Exception(ex)
                ' The wrapper prefixes the method and table name to the original message and keeps
                ' the original as InnerException, so callers can still inspect the underlying
                ' SqlException.
                Throw New ApplicationException("clsDbTRANSACTION.Insert: Error inserting record to table ""TRANSACTION"": " & ex.Message, ex)

            End Try

            ' The Return sits inside the tracer's Using, so the tracer is disposed after the value
            ' is produced.
            Return lngNewID

        End Using

    End Function

    ''' <summary>
    ''' Inserts a row with an explicit fldTransactionID and returns nothing, since the caller
    ''' already knows the key. All other arguments follow the same rules as the function overload.
    ''' </summary>
    Friend Shared Sub Insert(ByVal lngfldTransactionID As Long, ByVal strfldProductCode As String, ByVal strfldGradeCode As String, ByVal blnfldTransactionFresh As Boolean, ByVal strfldPackageCode As String, ByVal dtfldTransactionDateTime As DateTime, ByVal intfldTransactionExpiryOffset As Integer, ByVal dtfldTransactionExpiryDate As DateTime, ByVal intfldTransactionPieces As Integer?, ByVal decfldTransactionNetWeight As Decimal, ByVal blnfldTransactionExport As Boolean, ByVal shtfldOperatorCode As Short, ByVal blnfldTransactionCarton As Boolean, ByVal lngfldProductEAN As Long?, ByVal lngfldTransactionStateID As Long?, ByVal blnfldTransactionSold As Boolean?, ByVal strfldTransactionPC As String, ByVal lngfldBatchID As Long?, ByVal blnfldTrasnactionMark As Boolean?, ByVal strfldTrasnactionNote As String, ByVal strfldTransactionSupplier As String, ByVal decfldTransactionTareWeight As Decimal?, ByVal decfldTransactionPrice As Decimal?, ByVal strfldTransactionCustomer As String, ByVal strfldExternalSerial As String)

        ' Same tracing wrapper as the function overload. This overload has no return value to
        ' hold.
        Using tm As New TraceObject

            Try
                ' The three statements run as one batch on one command, so IDENTITY_INSERT is
                ' switched on, used and switched off within the same session. Only one table per
                ' session may have it on at a time, which is why it is turned off again before the
                ' connection goes back to the pool.
                Dim strInsertSQL As String = "SET IDENTITY_INSERT [TRANSACTION] ON; INSERT INTO [TRANSACTION] ([fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial]) VALUES (@fldTransactionID, @fldProductCode, @fldGradeCode, @fldTransactionFresh, @fldPackageCode, @fldTransactionDateTime, @fldTransactionExpiryOffset, @fldTransactionExpiryDate, @fldTransactionPieces, @fldTransactionNetWeight, @fldTransactionExport, @fldOperatorCode, @fldTransactionCarton, @fldProductEAN, @fldTransactionStateID, @fldTransactionSold, @fldTransactionPC, @fldBatchID, @fldTrasnactionMark, @fldTrasnactionNote, @fldTransactionSupplier, @fldTransactionTareWeight, @fldTransactionPrice, @fldTransactionCustomer, @fldExternalSerial); SET IDENTITY_INSERT [TRANSACTION] OFF"

                Using conERP As New SqlConnection(g_strConnectionString)
                    conERP.Open()
                    Using comERP As New SqlCommand(strInsertSQL, conERP)
                        comERP.CommandTimeout = 5
                        ' The explicit key is bound as BigInt, matching FieldTypefldTransactionID,
                        ' and it lands in the identity column only because IDENTITY_INSERT is on
                        ' for this batch.
                        comERP.Parameters.Add("@fldTransactionID", SqlDbType.BigInt).Value = lngfldTransactionID
                        comERP.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                        comERP.Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = strfldGradeCode
                        comERP.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = blnfldTransactionFresh
                        comERP.Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = strfldPackageCode
                        comERP.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = dtfldTransactionDateTime
                        comERP.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = intfldTransactionExpiryOffset
                        comERP.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = dtfldTransactionExpiryDate
                        ' From here on the binding matches the function overload line for line:
                        ' Nothing becomes DBNull.Value, and other values are stored as given.
                        If intfldTransactionPieces Is Nothing Then
                            comERP.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = intfldTransactionPieces
                        End If
                        comERP.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = decfldTransactionNetWeight
                        comERP.Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = blnfldTransactionExport
                        comERP.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                        comERP.Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = blnfldTransactionCarton
                        ' A Nothing EAN is stored as NULL. Any other Long is stored as is.
                        If lngfldProductEAN Is Nothing Then
                            comERP.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = lngfldProductEAN
                        End If
                        If lngfldTransactionStateID Is Nothing Then
                            comERP.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
                        End If
                        If blnfldTransactionSold Is Nothing Then
                            comERP.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = blnfldTransactionSold
                        End If
                        ' Only Nothing becomes NULL here as well; an empty string stays empty.
                        If strfldTransactionPC Is Nothing Then
                            comERP.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = strfldTransactionPC
                        End If
                        If lngfldBatchID Is Nothing Then
                            comERP.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = lngfldBatchID
                        End If
                        If blnfldTrasnactionMark Is Nothing Then
                            comERP.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = blnfldTrasnactionMark
                        End If
                        If strfldTrasnactionNote Is Nothing Then
                            comERP.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = strfldTrasnactionNote
                        End If
                        If strfldTransactionSupplier Is Nothing Then
                            comERP.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = strfldTransactionSupplier
                        End If
                        ' Tare weight and price are optional Money values. Net weight above is
                        ' always written.
                        If decfldTransactionTareWeight Is Nothing Then
                            comERP.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = decfldTransactionTareWeight
                        End If
                        If decfldTransactionPrice Is Nothing Then
                            comERP.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = decfldTransactionPrice
                        End If
                        If strfldTransactionCustomer Is Nothing Then
                            comERP.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = strfldTransactionCustomer
                        End If
                        ' This is again the only Unicode parameter in the statement.
                        If strfldExternalSerial Is Nothing Then
                            comERP.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            comERP.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = strfldExternalSerial
                        End If
                        ' No identity query follows, since the key was supplied by the caller.
                        comERP.ExecuteNonQuery()
                    End Using

                    ' The close follows the insert directly, and the IDENTITY_INSERT OFF in the
                    ' batch has already run by this point.
                    conERP.Close()
                End Using

            Catch exThread As Threading.ThreadAbortException
                ' As in the other overload, a thread abort is traced and rethrown without
                ' wrapping, and this clause must stay ahead of the general one.
                tm.Exception(exThread)
                Throw

            Catch ex As Exception
                tm.Exception(ex)
                ' The message text matches the function overload, so a caller reading it cannot
                ' tell which overload failed; the stack trace of the inner exception can.
                Throw New ApplicationException("clsDbTRANSACTION.Insert: Error inserting record to table ""TRANSACTION"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

End Class
