' Writes rows into the SQL Server table [Transaction] through ADO.NET and publishes each column's
' name and SQL type as a pair of constants. Two shared Insert overloads take one argument per
' column: the function lets the database assign fldTransactionID and returns it, while the sub
' supplies that ID itself under IDENTITY_INSERT. Each call opens its own connection from the
' global connection string, binds every argument as a typed named parameter, runs the statement
' and closes the connection. Optional columns get NULL when their argument is Nothing. Failures go
' to a TraceObject and are rethrown: thread aborts unchanged, everything else wrapped in an
' ApplicationException.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbTransaction

    ' structure fields
    Public Const FieldNamefldTransactionID As String = "fldTransactionID"
    ''' <summary>
    ''' Each column has a FieldName constant holding its exact column name and a FieldType constant
    ''' holding its SqlDbType. fldTransactionID is BigInt and is the identity column; the function
    ''' overload leaves it to the database, and the sub overload writes it under IDENTITY_INSERT.
    ''' </summary>
    Public Const FieldTypefldTransactionID As Data.SqlDbType = Data.SqlDbType.BigInt
    Public Const FieldNamefldProductCode As String = "fldProductCode"
    Public Const FieldTypefldProductCode As Data.SqlDbType = Data.SqlDbType.VarChar
    Public Const FieldNamefldGradeCode As String = "fldGradeCode"
    Public Const FieldTypefldGradeCode As Data.SqlDbType = Data.SqlDbType.VarChar
    Public Const FieldNamefldTransactionFresh As String = "fldTransactionFresh"
    Public Const FieldTypefldTransactionFresh As Data.SqlDbType = Data.SqlDbType.Bit
    Public Const FieldNamefldPackageCode As String = "fldPackageCode"
    Public Const FieldTypefldPackageCode As Data.SqlDbType = Data.SqlDbType.VarChar
    Public Const FieldNamefldTransactionDateTime As String = "fldTransactionDateTime"
    Public Const FieldTypefldTransactionDateTime As Data.SqlDbType = Data.SqlDbType.DateTime
    Public Const FieldNamefldTransactionExpiryOffset As String = "fldTransactionExpiryOffset"
    Public Const FieldTypefldTransactionExpiryOffset As Data.SqlDbType = Data.SqlDbType.Int
    Public Const FieldNamefldTransactionExpiryDate As String = "fldTransactionExpiryDate"
    Public Const FieldTypefldTransactionExpiryDate As Data.SqlDbType = Data.SqlDbType.DateTime
    Public Const FieldNamefldTransactionPieces As String = "fldTransactionPieces"
    Public Const FieldTypefldTransactionPieces As Data.SqlDbType = Data.SqlDbType.Int
    Public Const FieldNamefldTransactionNetWeight As String = "fldTransactionNetWeight"
    ''' <summary>
    ''' Net weight, tare weight and price are all typed Money. Both Insert overloads bind them as
    ''' Money too, so the constants and the parameters agree for these columns.
    ''' </summary>
    Public Const FieldTypefldTransactionNetWeight As Data.SqlDbType = Data.SqlDbType.Money
    Public Const FieldNamefldTransactionExport As String = "fldTransactionExport"
    Public Const FieldTypefldTransactionExport As Data.SqlDbType = Data.SqlDbType.Bit
    Public Const FieldNamefldOperatorCode As String = "fldOperatorCode"
    Public Const FieldTypefldOperatorCode As Data.SqlDbType = Data.SqlDbType.SmallInt
    Public Const FieldNamefldTransactionCarton As String = "fldTransactionCarton"
    Public Const FieldTypefldTransactionCarton As Data.SqlDbType = Data.SqlDbType.Bit
    Public Const FieldNamefldProductEAN As String = "fldProductEAN"
    Public Const FieldTypefldProductEAN As Data.SqlDbType = Data.SqlDbType.BigInt
    Public Const FieldNamefldTransactionStateID As String = "fldTransactionStateID"
    Public Const FieldTypefldTransactionStateID As Data.SqlDbType = Data.SqlDbType.BigInt
    Public Const FieldNamefldTransactionSold As String = "fldTransactionSold"
    Public Const FieldTypefldTransactionSold As Data.SqlDbType = Data.SqlDbType.Bit
    Public Const FieldNamefldTransactionPC As String = "fldTransactionPC"
    Public Const FieldTypefldTransactionPC As Data.SqlDbType = Data.SqlDbType.VarChar
    Public Const FieldNamefldBatchID As String = "fldBatchID"
    Public Const FieldTypefldBatchID As Data.SqlDbType = Data.SqlDbType.BigInt
    ''' <summary>
    ''' These name strings must match the table's columns character for character. Both INSERT
    ''' statements below spell the Mark and Note columns the same way as these strings, and a
    ''' spelling change has to be made in all three places.
    ''' </summary>
    Public Const FieldNamefldTrasnactionMark As String = "fldTrasnactionMark"
    Public Const FieldTypefldTrasnactionMark As Data.SqlDbType = Data.SqlDbType.Bit
    Public Const FieldNamefldTrasnactionNote As String = "fldTrasnactionNote"
    Public Const FieldTypefldTrasnactionNote As Data.SqlDbType = Data.SqlDbType.VarChar
    Public Const FieldNamefldTransactionSupplier As String = "fldTransactionSupplier"
    Public Const FieldTypefldTransactionSupplier As Data.SqlDbType = Data.SqlDbType.VarChar
    Public Const FieldNamefldTransactionPrice As String = "fldTransactionPrice"
    Public Const FieldTypefldTransactionPrice As Data.SqlDbType = Data.SqlDbType.Money
    Public Const FieldNamefldTransactionCustomer As String = "fldTransactionCustomer"
    Public Const FieldTypefldTransactionCustomer As Data.SqlDbType = Data.SqlDbType.VarChar
    Public Const FieldNamefldTransactionTareWeight As String = "fldTransactionTareWeight"
    Public Const FieldTypefldTransactionTareWeight As Data.SqlDbType = Data.SqlDbType.Money
    Public Const FieldNamefldExternalSerial As String = "fldExternalSerial"
    ''' <summary>
    ''' This is the only string column typed NVarChar; every other text column here is VarChar, and
    ''' the Insert parameters follow the same split.
    ''' </summary>
    Public Const FieldTypefldExternalSerial As Data.SqlDbType = Data.SqlDbType.NVarChar
    Public Const FieldNamefldIsProcessed As String = "fldIsProcessed"
    Public Const FieldTypefldIsProcessed As Data.SqlDbType = Data.SqlDbType.Bit
    Public Const FieldNamefldTransactionActualWeight As String = "fldTransactionActualWeight"
    ''' <summary>
    ''' Actual weight is Decimal rather than Money, unlike the net and tare weights. Its parameter
    ''' is bound as Decimal with no precision or scale set on it.
    ''' </summary>
    Public Const FieldTypefldTransactionActualWeight As Data.SqlDbType = Data.SqlDbType.Decimal

    ''' <summary>
    ''' Inserts one row and returns the identity value the database assigns to fldTransactionID.
    ''' Both overloads write their names and types inline instead of reading the constants above, so
    ''' a column change means editing the constants, the SQL text and the parameter list of each
    ''' overload. Non-nullable arguments are always written as given. Each nullable argument becomes
    ''' NULL when it is Nothing.
    ''' </summary>
    Friend Shared Function Insert(strfldProductCode As String, strfldGradeCode As String, blnfldTransactionFresh As Boolean, strfldPackageCode As String, dtfldTransactionDateTime As DateTime, intfldTransactionExpiryOffset As Int32, dtfldTransactionExpiryDate As DateTime, intfldTransactionPieces As Int32?, decfldTransactionNetWeight As Decimal, blnfldTransactionExport As Boolean, shtfldOperatorCode As Int16, blnfldTransactionCarton As Boolean, lngfldProductEAN As Int64?, lngfldTransactionStateID As Int64?, blnfldTransactionSold As Boolean?, strfldTransactionPC As String, lngfldBatchID As Int64?, blnfldTrasnactionMark As Boolean?, strfldTrasnactionNote As String, strfldTransactionSupplier As String, decfldTransactionPrice As Decimal?, strfldTransactionCustomer As String, decfldTransactionTareWeight As Decimal?, strfldExternalSerial As String, blnfldIsProcessed As Boolean?, decfldTransactionActualWeight As Decimal?) As Int64

        ' The tracer lives for the whole call, so it is still in scope in both Catch blocks. It is
        ' disposed whether the method returns or throws.
        Using objTracer As TraceObject = New TraceObject()
            Try
                ' fldTransactionID is left out of the column list so the identity column generates
                ' it. There are 26 columns and 26 placeholders, each named after its column.
                Dim _Insert As String = "INSERT INTO [Transaction] ([fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight]) VALUES (@fldProductCode, @fldGradeCode, @fldTransactionFresh, @fldPackageCode, @fldTransactionDateTime, @fldTransactionExpiryOffset, @fldTransactionExpiryDate, @fldTransactionPieces, @fldTransactionNetWeight, @fldTransactionExport, @fldOperatorCode, @fldTransactionCarton, @fldProductEAN, @fldTransactionStateID, @fldTransactionSold, @fldTransactionPC, @fldBatchID, @fldTrasnactionMark, @fldTrasnactionNote, @fldTransactionSupplier, @fldTransactionPrice, @fldTransactionCustomer, @fldTransactionTareWeight, @fldExternalSerial, @fldIsProcessed, @fldTransactionActualWeight)"
                ' Receives the generated key from the second command. It is only assigned once
                ' that command succeeds.
                Dim lngfldTransactionID As Int64

                ' Each call opens and disposes its own connection. No transaction spans this
                ' insert and any other call.
                Using objConnection As New SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlCommand(_Insert, objConnection)
                        ' Raises the limit to 60 seconds from the SqlCommand default of 30, so a
                        ' slow insert runs twice as long before it times out and lands in the
                        ' generic Catch.
                        objCommand.CommandTimeout = 60
                        ' Product, grade and package codes are assigned with no Nothing check. A
                        ' parameter whose Value is Nothing counts as not supplied, so SQL Server
                        ' rejects the statement. Callers must therefore pass a string, even an
                        ' empty one, for these three.
                        objCommand.Parameters.Add("@fldProductCode", Data.SqlDbType.VarChar).Value = strfldProductCode
                        objCommand.Parameters.Add("@fldGradeCode", Data.SqlDbType.VarChar).Value = strfldGradeCode
                        objCommand.Parameters.Add("@fldTransactionFresh", Data.SqlDbType.Bit).Value = blnfldTransactionFresh
                        objCommand.Parameters.Add("@fldPackageCode", Data.SqlDbType.VarChar).Value = strfldPackageCode
                        ' Both dates are bound as SQL datetime. A default DateTime lies below the
                        ' lowest value that type accepts, so passing an unset date fails before
                        ' the row is written.
                        objCommand.Parameters.Add("@fldTransactionDateTime", Data.SqlDbType.DateTime).Value = dtfldTransactionDateTime
                        ' The expiry offset and the expiry date are stored exactly as passed.
                        ' Nothing here derives one from the other, so keeping them consistent is
                        ' up to the caller.
                        objCommand.Parameters.Add("@fldTransactionExpiryOffset", Data.SqlDbType.Int).Value = intfldTransactionExpiryOffset
                        objCommand.Parameters.Add("@fldTransactionExpiryDate", Data.SqlDbType.DateTime).Value = dtfldTransactionExpiryDate
                        ' Each nullable argument follows this pattern. Nothing is sent as
                        ' DBNull.Value so the column gets NULL, while a value such as 0 is stored
                        ' as 0, not NULL.
                        If intfldTransactionPieces Is Nothing Then
                            objCommand.Parameters.Add("@fldTransactionPieces", Data.SqlDbType.Int).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldTransactionPieces", Data.SqlDbType.Int).Value = intfldTransactionPieces
                        End If
                        ' Net weight is non-nullable and is always written, unlike the optional
                        ' tare weight and price further down.
                        objCommand.Parameters.Add("@fldTransactionNetWeight", Data.SqlDbType.Money).Value = decfldTransactionNetWeight
                        objCommand.Parameters.Add("@fldTransactionExport", Data.SqlDbType.Bit).Value = blnfldTransactionExport
                        ' An Int16 argument matches SmallInt, so operator codes run from -32768 to
                        ' 32767. The range is enforced by the .NET type before the value reaches
                        ' SQL.
                        objCommand.Parameters.Add("@fldOperatorCode", Data.SqlDbType.SmallInt).Value = shtfldOperatorCode
                        objCommand.Parameters.Add("@fldTransactionCarton", Data.SqlDbType.Bit).Value = blnfldTransactionCarton
                        If lngfldProductEAN Is Nothing Then
                            objCommand.Parameters.Add("@fldProductEAN", Data.SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldProductEAN", Data.SqlDbType.BigInt).Value = lngfldProductEAN
                        End If
                        If lngfldTransactionStateID Is Nothing Then
                            objCommand.Parameters.Add("@fldTransactionStateID", Data.SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldTransactionStateID", Data.SqlDbType.BigInt).Value = lngfldTransactionStateID
                        End If
                        If blnfldTransactionSold Is Nothing Then
                            objCommand.Parameters.Add("@fldTransactionSold", Data.SqlDbType.Bit).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldTransactionSold", Data.SqlDbType.Bit).Value = blnfldTransactionSold
                        End If

                        ' For string columns only Nothing becomes NULL. An empty string is not
                        ' Nothing, so it is stored as an empty value.
                        If strfldTransactionPC Is Nothing Then
                            objCommand.Parameters.Add("@fldTransactionPC", Data.SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldTransactionPC", Data.SqlDbType.VarChar).Value = strfldTransactionPC
                        End If

                        ' The batch ID is optional, so a transaction row can be inserted without
                        ' belonging to any batch.
                        If lngfldBatchID Is Nothing Then
                            objCommand.Parameters.Add("@fldBatchID", Data.SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldBatchID", Data.SqlDbType.BigInt).Value = lngfldBatchID
                        End If

                        If blnfldTrasnactionMark Is Nothing Then
                            objCommand.Parameters.Add("@fldTrasnactionMark", Data.SqlDbType.Bit).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldTrasnactionMark", Data.SqlDbType.Bit).Value = blnfldTrasnactionMark
                        End If

                        If strfldTrasnactionNote Is Nothing Then
                            objCommand.Parameters.Add("@fldTrasnactionNote", Data.SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldTrasnactionNote", Data.SqlDbType.VarChar).Value = strfldTrasnactionNote
                        End If

                        If strfldTransactionSupplier Is Nothing Then
                            objCommand.Parameters.Add("@fldTransactionSupplier", Data.SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldTransactionSupplier", Data.SqlDbType.VarChar).Value = strfldTransactionSupplier
                        End If

                        If decfldTransactionPrice Is Nothing Then
                            objCommand.Parameters.Add("@fldTransactionPrice", Data.SqlDbType.Money).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldTransactionPrice", Data.SqlDbType.Money).Value = decfldTransactionPrice
                        End If

                        If strfldTransactionCustomer Is Nothing Then
                            objCommand.Parameters.Add("@fldTransactionCustomer", Data.SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldTransactionCustomer", Data.SqlDbType.VarChar).Value = strfldTransactionCustomer
                        End If

                        If decfldTransactionTareWeight Is Nothing Then
                            objCommand.Parameters.Add("@fldTransactionTareWeight", Data.SqlDbType.Money).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldTransactionTareWeight", Data.SqlDbType.Money).Value = decfldTransactionTareWeight
                        End If

                        ' The serial is sent as NVarChar, so its characters reach the server as
                        ' Unicode. The VarChar strings go through the server's code-page
                        ' conversion instead.
                        If strfldExternalSerial Is Nothing Then
                            objCommand.Parameters.Add("@fldExternalSerial", Data.SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldExternalSerial", Data.SqlDbType.NVarChar).Value = strfldExternalSerial
                        End If

                        If blnfldIsProcessed Is Nothing Then
                            objCommand.Parameters.Add("@fldIsProcessed", Data.SqlDbType.Bit).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldIsProcessed", Data.SqlDbType.Bit).Value = blnfldIsProcessed
                        End If

                        ' A Decimal parameter with no precision or scale set takes them from the
                        ' value, and the column's own type governs what is finally stored.
                        If decfldTransactionActualWeight Is Nothing Then
                            objCommand.Parameters.Add("@fldTransactionActualWeight", Data.SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldTransactionActualWeight", Data.SqlDbType.Decimal).Value = decfldTransactionActualWeight
                        End If


                        ' The affected-row count is ignored. A failed insert shows up only as an
                        ' exception, not as a zero count.
                        objCommand.ExecuteNonQuery()
                    End Using
                    ' @@Identity is tracked per session, so it must run on this same open
                    ' connection, after the insert and before the connection closes. Run on a new
                    ' connection, it would not see this insert's key.
                    Using objCommand As New SqlCommand("SELECT @@Identity", objConnection)
                        objCommand.CommandTimeout = 60
                        ' ExecuteScalar returns the identity as a boxed numeric value, and CType
                        ' converts it to Int64 at run time. A generated key of 1234, for example,
                        ' comes back as 1234L.
                        lngfldTransactionID = CType(objCommand.ExecuteScalar, Int64)
                    End Using
                    ' Closing here returns the connection before the key is handed back. The
                    ' enclosing Using still disposes it if anything above throws first.
                    objConnection.Close()
                End Using

                ' The returned key lets callers refer to the new row without reading it back.
                Return lngfldTransactionID
            Catch ex As Threading.ThreadAbortException
                objTracer.Exception(ex)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                ' Every other failure is traced and then wrapped. This covers connection errors,
                ' rejected parameters, timeouts and a failed identity conversion. The message
                ' names the table and repeats the inner message, and the original exception is
                ' kept as InnerException.
                Throw New ApplicationException("clsDbTransaction.Insert: Error inserting record to table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Inserts one row with a caller-chosen fldTransactionID and otherwise mirrors the function
    ''' overload argument for argument. It returns nothing because the caller already holds the key.
    ''' The connection's login needs permission to switch IDENTITY_INSERT on for the table.
    ''' </summary>
    Friend Shared Sub Insert(lngfldTransactionID As Int64, strfldProductCode As String, strfldGradeCode As String, blnfldTransactionFresh As Boolean, strfldPackageCode As String, dtfldTransactionDateTime As DateTime, intfldTransactionExpiryOffset As Int32, dtfldTransactionExpiryDate As DateTime, intfldTransactionPieces As Int32?, decfldTransactionNetWeight As Decimal, blnfldTransactionExport As Boolean, shtfldOperatorCode As Int16, blnfldTransactionCarton As Boolean, lngfldProductEAN As Int64?, lngfldTransactionStateID As Int64?, blnfldTransactionSold As Boolean?, strfldTransactionPC As String, lngfldBatchID As Int64?, blnfldTrasnactionMark As Boolean?, strfldTrasnactionNote As String, strfldTransactionSupplier As String, decfldTransactionPrice As Decimal?, strfldTransactionCustomer As String, decfldTransactionTareWeight As Decimal?, strfldExternalSerial As String, blnfldIsProcessed As Boolean?, decfldTransactionActualWeight As Decimal?)

        Using objTracer As TraceObject = New TraceObject()
            Try
                ' IDENTITY_INSERT is a session setting, so the ON, the insert and the OFF are sent
                ' as one batch on one command. That keeps the explicit-ID mode confined to this
                ' single statement on this connection.
                Dim _Insert As String = "SET IDENTITY_INSERT [Transaction] ON; INSERT INTO [Transaction] ([fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight]) VALUES (@fldTransactionID, @fldProductCode, @fldGradeCode, @fldTransactionFresh, @fldPackageCode, @fldTransactionDateTime, @fldTransactionExpiryOffset, @fldTransactionExpiryDate, @fldTransactionPieces, @fldTransactionNetWeight, @fldTransactionExport, @fldOperatorCode, @fldTransactionCarton, @fldProductEAN, @fldTransactionStateID, @fldTransactionSold, @fldTransactionPC, @fldBatchID, @fldTrasnactionMark, @fldTrasnactionNote, @fldTransactionSupplier, @fldTransactionPrice, @fldTransactionCustomer, @fldTransactionTareWeight, @fldExternalSerial, @fldIsProcessed, @fldTransactionActualWeight); SET IDENTITY_INSERT [Transaction] OFF"

                ' As in the function overload, the connection is opened for this call alone and
                ' disposed when it ends.
                Using objConnection As New SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlCommand(_Insert, objConnection)
                        objCommand.CommandTimeout = 60
                        ' The ID is written as given. If it is above the table's current identity
                        ' value, SQL Server moves the identity up to it. For example, with a
                        ' current value of 100, an increment of 1 and an insert of 500 here, the
                        ' next generated key is 501.
                        objCommand.Parameters.Add("@fldTransactionID", Data.SqlDbType.BigInt).Value = lngfldTransactionID
                        ' The same rule applies here: product, grade and package codes have no
                        ' Nothing check, so they must be strings for the statement to run.
                        objCommand.Parameters.Add("@fldProductCode", Data.SqlDbType.VarChar).Value = strfldProductCode
                        objCommand.Parameters.Add("@fldGradeCode", Data.SqlDbType.VarChar).Value = strfldGradeCode
                        objCommand.Parameters.Add("@fldTransactionFresh", Data.SqlDbType.Bit).Value = blnfldTransactionFresh
                        objCommand.Parameters.Add("@fldPackageCode", Data.SqlDbType.VarChar).Value = strfldPackageCode
                        objCommand.Parameters.Add("@fldTransactionDateTime", Data.SqlDbType.DateTime).Value = dtfldTransactionDateTime
                        objCommand.Parameters.Add("@fldTransactionExpiryOffset", Data.SqlDbType.Int).Value = intfldTransactionExpiryOffset
                        objCommand.Parameters.Add("@fldTransactionExpiryDate", Data.SqlDbType.DateTime).Value = dtfldTransactionExpiryDate
                        ' From here on each argument is bound exactly as in the function overload.
                        ' Named parameters are matched by name, not by position, so the order of
                        ' these Add calls need not follow the VALUES list.
                        If intfldTransactionPieces Is Nothing Then
                            objCommand.Parameters.Add("@fldTransactionPieces", Data.SqlDbType.Int).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldTransactionPieces", Data.SqlDbType.Int).Value = intfldTransactionPieces
                        End If
                        objCommand.Parameters.Add("@fldTransactionNetWeight", Data.SqlDbType.Money).Value = decfldTransactionNetWeight
                        objCommand.Parameters.Add("@fldTransactionExport", Data.SqlDbType.Bit).Value = blnfldTransactionExport
                        objCommand.Parameters.Add("@fldOperatorCode", Data.SqlDbType.SmallInt).Value = shtfldOperatorCode
                        objCommand.Parameters.Add("@fldTransactionCarton", Data.SqlDbType.Bit).Value = blnfldTransactionCarton
                        If lngfldProductEAN Is Nothing Then
                            objCommand.Parameters.Add("@fldProductEAN", Data.SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldProductEAN", Data.SqlDbType.BigInt).Value = lngfldProductEAN
                        End If
                        If lngfldTransactionStateID Is Nothing Then
                            objCommand.Parameters.Add("@fldTransactionStateID", Data.SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldTransactionStateID", Data.SqlDbType.BigInt).Value = lngfldTransactionStateID
                        End If
                        If blnfldTransactionSold Is Nothing Then
                            objCommand.Parameters.Add("@fldTransactionSold", Data.SqlDbType.Bit).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldTransactionSold", Data.SqlDbType.Bit).Value = blnfldTransactionSold
                        End If

                        If strfldTransactionPC Is Nothing Then
                            objCommand.Parameters.Add("@fldTransactionPC", Data.SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldTransactionPC", Data.SqlDbType.VarChar).Value = strfldTransactionPC
                        End If

                        If lngfldBatchID Is Nothing Then
                            objCommand.Parameters.Add("@fldBatchID", Data.SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldBatchID", Data.SqlDbType.BigInt).Value = lngfldBatchID
                        End If

                        If blnfldTrasnactionMark Is Nothing Then
                            objCommand.Parameters.Add("@fldTrasnactionMark", Data.SqlDbType.Bit).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldTrasnactionMark", Data.SqlDbType.Bit).Value = blnfldTrasnactionMark
                        End If

                        If strfldTrasnactionNote Is Nothing Then
                            objCommand.Parameters.Add("@fldTrasnactionNote", Data.SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldTrasnactionNote", Data.SqlDbType.VarChar).Value = strfldTrasnactionNote
                        End If

                        If strfldTransactionSupplier Is Nothing Then
                            objCommand.Parameters.Add("@fldTransactionSupplier", Data.SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldTransactionSupplier", Data.SqlDbType.VarChar).Value = strfldTransactionSupplier
                        End If

                        If decfldTransactionPrice Is Nothing Then
                            objCommand.Parameters.Add("@fldTransactionPrice", Data.SqlDbType.Money).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldTransactionPrice", Data.SqlDbType.Money).Value = decfldTransactionPrice
                        End If

                        If strfldTransactionCustomer Is Nothing Then
                            objCommand.Parameters.Add("@fldTransactionCustomer", Data.SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldTransactionCustomer", Data.SqlDbType.VarChar).Value = strfldTransactionCustomer
                        End If

                        If decfldTransactionTareWeight Is Nothing Then
                            objCommand.Parameters.Add("@fldTransactionTareWeight", Data.SqlDbType.Money).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldTransactionTareWeight", Data.SqlDbType.Money).Value = decfldTransactionTareWeight
                        End If

                        If strfldExternalSerial Is Nothing Then
                            objCommand.Parameters.Add("@fldExternalSerial", Data.SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldExternalSerial", Data.SqlDbType.NVarChar).Value = strfldExternalSerial
                        End If

                        If blnfldIsProcessed Is Nothing Then
                            objCommand.Parameters.Add("@fldIsProcessed", Data.SqlDbType.Bit).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldIsProcessed", Data.SqlDbType.Bit).Value = blnfldIsProcessed
                        End If

                        ' Actual weight again goes in as an unsized Decimal, matching the function
                        ' overload.
                        If decfldTransactionActualWeight Is Nothing Then
                            objCommand.Parameters.Add("@fldTransactionActualWeight", Data.SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            objCommand.Parameters.Add("@fldTransactionActualWeight", Data.SqlDbType.Decimal).Value = decfldTransactionActualWeight
                        End If


                        ' The explicit ID makes an @@Identity query unnecessary, so the command
                        ' that executes the batch is the only one this method runs.
                        objCommand.ExecuteNonQuery()
                    End Using
                    ' This is the same early close as in the function overload. Disposal by Using
                    ' still covers the error path.
                    objConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' Thread aborts are traced and rethrown unwrapped, ahead of the general clause,
                ' just as in the function overload.
                objTracer.Exception(ex)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                ' The wrapped message is identical to the function overload's, so the text alone
                ' does not show which overload failed; the stack trace does.
                Throw New ApplicationException("clsDbTransaction.Insert: Error inserting record to table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

End Class
