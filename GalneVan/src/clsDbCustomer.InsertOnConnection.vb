' Writes one new row to the SQL Server table [Customer] through four shared routines that differ
' in where the values come from, which connection is used and who supplies fldCustomerID.
' InsertManualKeys and InsertAutoKeys read every value from a clsDrCustomer row. The two Insert
' overloads take one argument per column and turn Nothing into DBNull for the optional columns.
' InsertManualKeys opens and closes its own connection from g_strConnectionString, while the other
' three run on a connection the caller has already opened and keeps owning. Where the server
' assigns the key, a second command reads SELECT @@Identity on that same connection straight after
' the insert, and all four trace any failure and rethrow it.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbCustomer

#Region "Field Name Constants (generated)"
#End Region

#Region "Insert (generated)"

    ''' <summary>
    ''' Insert a record into the table [Customer] in the database
    ''' </summary>
    Friend Shared Sub InsertManualKeys(drRow As clsDrCustomer)
        ' Sends every column from drRow, fldCustomerID included, so the key value comes from the
        ' caller rather than the server, and nothing is returned or written back to the row. The
        ' connection exists only for this one statement, so this insert cannot share a connection
        ' with other statements the caller runs; use the routines that take scConnection when that
        ' is needed.
        Using tcTrace As New TraceObject
            ' Both Catch blocks trace and then throw, so a failure always reaches the caller, and
            ' the TraceObject is still disposed by its Using block on the way out.
            Try

                ' Set up the SQL command
                Const strSQL As String = "INSERT INTO [Customer] ([fldCustomerID], [fldCustomerCode], [fldCustomerName], " & _
                 "[fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], " & _
                 "[fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], " & _
                 "[fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], " & _
                 "[fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], " & _
                 "[IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID]) " & _
                "VALUES (@fldCustomerID, @fldCustomerCode, @fldCustomerName, " & _
                 "@fldCustomerAddress, @fldCustomerCity, @fldCustomerState, @fldCustomerPostcode, " & _
                 "@fldCustomerTel, @fldCustomerFax, @fldCustomerEmail, " & _
                 "@fldCustomerWeb, @fldCustomerABN, @fldCustomerContact1, " & _
                 "@fldCustomerContact2, @fldCustomerActive, @fldCustomerPoints, " & _
                 "@IsPosCustomer, @PosDiscountTypeID, @PosDiscountReasonID)"

                ' Create the command object and parameters
                Using conInsert As New SqlConnection(g_strConnectionString)

                    ' Open the database connection as late as possible and close it as
                    '  soon as possible
                    conInsert.Open()
                    ' The nested Using blocks dispose the command before the connection is closed.
                    Using cmdInsert As New SqlCommand(strSQL, conInsert)

                        ' Sixty seconds, twice the SqlCommand default of 30; on expiry the execute
                        ' throws a timeout SqlException, which the general Catch below wraps.
                        cmdInsert.CommandTimeout = 60

                        ' Setup the parameters
                        cmdInsert.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldCustomerID)
                        ' Each value goes in exactly as the row holds it, with no Nothing check,
                        ' so a DBNull in the row is sent as SQL NULL. No Size is set on the
                        ' VarChar parameters, so SqlClient derives each length from the value it
                        ' is given.
                        cmdInsert.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerCode)
                        cmdInsert.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerName)
                        cmdInsert.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerAddress)
                        cmdInsert.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerCity)
                        cmdInsert.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerState)
                        cmdInsert.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerPostcode)
                        cmdInsert.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerTel)
                        cmdInsert.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerFax)
                        cmdInsert.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerEmail)
                        cmdInsert.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerWeb)
                        cmdInsert.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerABN)
                        cmdInsert.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerContact1)
                        cmdInsert.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerContact2)
                        ' A Bit parameter takes the row's Boolean; a value SqlClient cannot
                        ' convert to bit makes the execute throw, and that failure ends up in the
                        ' wrapped ApplicationException.
                        cmdInsert.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = drRow.Item(FieldNamefldCustomerActive)
                        ' Points and the two discount IDs travel as BigInt, matching the Int64
                        ' type used for them by the overloads below.
                        cmdInsert.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldCustomerPoints)
                        cmdInsert.Parameters.Add("@IsPosCustomer", SqlDbType.Bit).Value = drRow.Item(FieldNameIsPosCustomer)
                        cmdInsert.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt).Value = drRow.Item(FieldNamePosDiscountTypeID)
                        cmdInsert.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt).Value = drRow.Item(FieldNamePosDiscountReasonID)

                        ' Any server-side rejection of the row, such as a constraint violation,
                        ' surfaces here as a SqlException and is wrapped by the general Catch.
                        cmdInsert.ExecuteNonQuery()

                    End Using
                    ' Returns the connection before End Using runs; Dispose at End Using also
                    ' closes it, so an exception that skips this line still releases the
                    ' connection.
                    conInsert.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                ' Thread aborts are traced and rethrown unchanged with a bare Throw, which keeps
                ' the original stack trace, and the runtime would re-raise a ThreadAbortException
                ' at the end of the Catch anyway.
                tcTrace.Exception(ex)
                Throw

            Catch ex As Exception
                ' Every other failure, including a connection string that cannot be opened, is
                ' traced here before being wrapped.
                tcTrace.Exception(ex)
                ' The original exception is kept as InnerException, so callers can still inspect
                ' the SqlException; the message prefix is the same one the Insert overloads use,
                ' so only the inner stack trace tells these routines apart.
                Throw New ApplicationException("clsDbCustomer.Insert: Error inserting record to table ""Customer"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Insert a record into the table [Customer] in the database
    ''' </summary>
    Friend Shared Function Insert(scConnection As SqlConnection, _
                                  strfldCustomerCode As String, _
                                  strfldCustomerName As String, _
                                  strfldCustomerAddress As String, _
                                  strfldCustomerCity As String, _
                                  strfldCustomerState As String, _
                                  strfldCustomerPostcode As String, _
                                  strfldCustomerTel As String, _
                                  strfldCustomerFax As String, _
                                  strfldCustomerEmail As String, _
                                  strfldCustomerWeb As String, _
                                  strfldCustomerABN As String, _
                                  strfldCustomerContact1 As String, _
                                  strfldCustomerContact2 As String, _
                                  blnfldCustomerActive As Boolean?, _
                                  lngfldCustomerPoints As Int64?, _
                                  blnIsPosCustomer As Boolean?, _
                                  lngPosDiscountTypeID As Int64?, _
                                  lngPosDiscountReasonID As Int64?) As Int64
        ' Inserts a row whose key the server generates and returns that key. scConnection must
        ' already be open and stays open afterwards. Neither command is given a Transaction, so
        ' the connection must not have a pending local SqlTransaction, or SqlClient refuses to
        ' execute. Code and name are passed as given; the other sixteen arguments are optional,
        ' and Nothing in any of them stores NULL.
        Using tcTrace As New TraceObject

            ' Declared outside the Try so the Return after End Try can see it; because every Catch
            ' rethrows, the Return is reached only with the value read from @@Identity.
            Dim lngNewID As Int64

            Try

                ' Set up the SQL command
                Const strSQL As String = "INSERT INTO [Customer] ([fldCustomerCode], [fldCustomerName], " & _
                 "[fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], " & _
                 "[fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], " & _
                 "[fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], " & _
                 "[fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], " & _
                 "[IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID]) " & _
                "VALUES (@fldCustomerCode, @fldCustomerName, " & _
                 "@fldCustomerAddress, @fldCustomerCity, @fldCustomerState, @fldCustomerPostcode, " & _
                 "@fldCustomerTel, @fldCustomerFax, @fldCustomerEmail, " & _
                 "@fldCustomerWeb, @fldCustomerABN, @fldCustomerContact1, " & _
                 "@fldCustomerContact2, @fldCustomerActive, @fldCustomerPoints, " & _
                 "@IsPosCustomer, @PosDiscountTypeID, @PosDiscountReasonID)"

                ' Create the command object and parameters
                Using cmdInsert As New SqlCommand(strSQL, scConnection)

                    ' Applies to the insert only; the identity query below sets its own 60-second
                    ' timeout.
                    cmdInsert.CommandTimeout = 60

                    ' Setup the parameters
                    cmdInsert.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = strfldCustomerCode
                    ' Code and name are the only columns sent without a Nothing check; a Nothing
                    ' here leaves the parameter without a value, SqlClient then fails the execute
                    ' with a parameter-not-supplied error, and the general Catch wraps it.
                    cmdInsert.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = strfldCustomerName
                    ' Each optional string maps only Nothing to DBNull and sends an empty string
                    ' as is. For example, City = Nothing and State = "" store NULL in
                    ' fldCustomerCity and an empty fldCustomerState.
                    If strfldCustomerAddress Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = strfldCustomerAddress
                    End If
                    If strfldCustomerCity Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = strfldCustomerCity
                    End If
                    If strfldCustomerState Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = strfldCustomerState
                    End If
                    If strfldCustomerPostcode Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = strfldCustomerPostcode
                    End If
                    ' Same Nothing-to-DBNull rule as the address columns; only a missing reference
                    ' becomes NULL.
                    If strfldCustomerTel Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = strfldCustomerTel
                    End If
                    If strfldCustomerFax Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = strfldCustomerFax
                    End If
                    If strfldCustomerEmail Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = strfldCustomerEmail
                    End If
                    If strfldCustomerWeb Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = strfldCustomerWeb
                    End If
                    If strfldCustomerABN Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = strfldCustomerABN
                    End If
                    If strfldCustomerContact1 Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = strfldCustomerContact1
                    End If
                    If strfldCustomerContact2 Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = strfldCustomerContact2
                    End If
                    ' For the nullable arguments Is Nothing means HasValue is False; otherwise the
                    ' boxed value is sent, so Active = False stores bit 0 while Active = Nothing
                    ' stores NULL.
                    If blnfldCustomerActive Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = blnfldCustomerActive
                    End If
                    ' A Points value of 0 is stored as 0, and only Nothing gives NULL.
                    If lngfldCustomerPoints Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = lngfldCustomerPoints
                    End If
                    If blnIsPosCustomer Is Nothing Then
                        cmdInsert.Parameters.Add("@IsPosCustomer", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@IsPosCustomer", SqlDbType.Bit).Value = blnIsPosCustomer
                    End If
                    ' The discount IDs follow the same rule, so a customer with no discount type
                    ' or reason gets NULL rather than 0.
                    If lngPosDiscountTypeID Is Nothing Then
                        cmdInsert.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt).Value = lngPosDiscountTypeID
                    End If
                    If lngPosDiscountReasonID Is Nothing Then
                        cmdInsert.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt).Value = lngPosDiscountReasonID
                    End If

                    ' Must finish before the identity query below, which reads the value this
                    ' statement generated.
                    cmdInsert.ExecuteNonQuery()

                End Using

                ' Get the new ID
                Using cmdInsert As New SqlCommand("SELECT @@Identity", scConnection)
                    ' @@Identity reports the last identity value produced in this connection's
                    ' session, in any scope. So the query has to use the same scConnection and run
                    ' straight after the insert, with no other insert on that connection in
                    ' between.
                    cmdInsert.CommandTimeout = 60
                    ' @@Identity comes back as a numeric value, boxed as Decimal, and CLng narrows
                    ' it: an insert that generated 1042 returns 1042. If no identity was produced,
                    ' the scalar is DBNull, CLng throws InvalidCastException, and the general
                    ' Catch wraps it.
                    lngNewID = CLng(cmdInsert.ExecuteScalar())
                End Using

            Catch ex As Threading.ThreadAbortException
                ' Same abort handling as the other routines: traced, then rethrown untouched.
                tcTrace.Exception(ex)
                Throw

            Catch ex As Exception
                ' Failures from either command, the insert or the identity read, land here.
                tcTrace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Insert: Error inserting record to table ""Customer"": " & ex.Message, ex)

            End Try

            ' Reached only after both commands succeed, since every Catch above rethrows.
            Return lngNewID
        End Using
    End Function

    ''' <summary>
    ''' Insert a record into the table [Customer] in the database
    ''' </summary>
    Friend Shared Sub Insert(scConnection As SqlConnection, _
                             lngfldCustomerID As Int64, _
                             strfldCustomerCode As String, _
                             strfldCustomerName As String, _
                             strfldCustomerAddress As String, _
                             strfldCustomerCity As String, _
                             strfldCustomerState As String, _
                             strfldCustomerPostcode As String, _
                             strfldCustomerTel As String, _
                             strfldCustomerFax As String, _
                             strfldCustomerEmail As String, _
                             strfldCustomerWeb As String, _
                             strfldCustomerABN As String, _
                             strfldCustomerContact1 As String, _
                             strfldCustomerContact2 As String, _
                             blnfldCustomerActive As Boolean?, _
                             lngfldCustomerPoints As Int64?, _
                             blnIsPosCustomer As Boolean?, _
                             lngPosDiscountTypeID As Int64?, _
                             lngPosDiscountReasonID As Int64?)
        ' Same column handling as the overload that returns a key, but the caller supplies
        ' lngfldCustomerID, so no identity read follows and nothing is returned. scConnection must
        ' be open and is neither opened nor closed here. As in the other overload, no Transaction
        ' is assigned, so the connection must not carry a pending local SqlTransaction.
        Using tcTrace As New TraceObject

            Try

                ' Set up the SQL command
                Const strSQL As String = "INSERT INTO [Customer] ([fldCustomerID], [fldCustomerCode], [fldCustomerName], " & _
                 "[fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], " & _
                 "[fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], " & _
                 "[fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], " & _
                 "[fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], " & _
                 "[IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID]) " & _
                "VALUES (@fldCustomerID, @fldCustomerCode, @fldCustomerName, " & _
                 "@fldCustomerAddress, @fldCustomerCity, @fldCustomerState, @fldCustomerPostcode, " & _
                 "@fldCustomerTel, @fldCustomerFax, @fldCustomerEmail, " & _
                 "@fldCustomerWeb, @fldCustomerABN, @fldCustomerContact1, " & _
                 "@fldCustomerContact2, @fldCustomerActive, @fldCustomerPoints, " & _
                 "@IsPosCustomer, @PosDiscountTypeID, @PosDiscountReasonID)"

                ' Create the command object and parameters
                Using cmdInsert As New SqlCommand(strSQL, scConnection)

                    ' Sixty seconds for the single insert; a timeout is wrapped like any other
                    ' failure.
                    cmdInsert.CommandTimeout = 60

                    ' Setup the parameters
                    cmdInsert.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
                    ' The key, code and name go in without a Nothing check; a Nothing code or name
                    ' leaves its parameter without a value and makes the execute fail.
                    cmdInsert.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = strfldCustomerCode
                    cmdInsert.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = strfldCustomerName
                    ' The optional columns repeat the overload above: Nothing becomes DBNull,
                    ' while any string, the empty string included, is stored as given.
                    If strfldCustomerAddress Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = strfldCustomerAddress
                    End If
                    If strfldCustomerCity Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = strfldCustomerCity
                    End If
                    If strfldCustomerState Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = strfldCustomerState
                    End If
                    If strfldCustomerPostcode Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = strfldCustomerPostcode
                    End If
                    If strfldCustomerTel Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = strfldCustomerTel
                    End If
                    If strfldCustomerFax Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = strfldCustomerFax
                    End If
                    If strfldCustomerEmail Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = strfldCustomerEmail
                    End If
                    If strfldCustomerWeb Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = strfldCustomerWeb
                    End If
                    If strfldCustomerABN Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = strfldCustomerABN
                    End If
                    If strfldCustomerContact1 Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = strfldCustomerContact1
                    End If
                    If strfldCustomerContact2 Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = strfldCustomerContact2
                    End If
                    ' The nullable Boolean and Int64 arguments store NULL only when they have no
                    ' value; False and 0 are stored as real values.
                    If blnfldCustomerActive Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = blnfldCustomerActive
                    End If
                    If lngfldCustomerPoints Is Nothing Then
                        cmdInsert.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = lngfldCustomerPoints
                    End If
                    If blnIsPosCustomer Is Nothing Then
                        cmdInsert.Parameters.Add("@IsPosCustomer", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@IsPosCustomer", SqlDbType.Bit).Value = blnIsPosCustomer
                    End If
                    If lngPosDiscountTypeID Is Nothing Then
                        cmdInsert.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt).Value = lngPosDiscountTypeID
                    End If
                    If lngPosDiscountReasonID Is Nothing Then
                        cmdInsert.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt).Value = lngPosDiscountReasonID
                    End If

                    ' The only command in this routine, so the caller's connection carries just
                    ' this one statement.
                    cmdInsert.ExecuteNonQuery()

                End Using

            Catch ex As Threading.ThreadAbortException
                ' Thread aborts pass through unwrapped after being traced.
                tcTrace.Exception(ex)
                Throw

            Catch ex As Exception
                ' Everything else is traced before the wrapper below is built.
                tcTrace.Exception(ex)
                ' The InnerException keeps the server's error; the message prefix matches the
                ' other Insert overload and InsertManualKeys.
                Throw New ApplicationException("clsDbCustomer.Insert: Error inserting record to table ""Customer"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Insert a record into the table [Customer] in the database
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(scConnection As SqlConnection, drRow As clsDrCustomer)
        ' Inserts every column from drRow except fldCustomerID, then stores the server-generated
        ' key back into that same row, so the caller's row object holds its new key afterwards. It
        ' runs on the caller's open scConnection, which stays open, and as with the Insert
        ' overloads no Transaction is assigned to either command.
        Using tcTrace As New TraceObject

            ' If the insert fails, the identity read never runs, so the row's fldCustomerID is
            ' left as it was.
            Try

                ' Set up the SQL command
                Const strSQL As String = "INSERT INTO [Customer] ([fldCustomerCode], [fldCustomerName], " & _
                 "[fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], " & _
                 "[fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], " & _
                 "[fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], " & _
                 "[fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], " & _
                 "[IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID]) " & _
                "VALUES (@fldCustomerCode, @fldCustomerName, " & _
                 "@fldCustomerAddress, @fldCustomerCity, @fldCustomerState, @fldCustomerPostcode, " & _
                 "@fldCustomerTel, @fldCustomerFax, @fldCustomerEmail, " & _
                 "@fldCustomerWeb, @fldCustomerABN, @fldCustomerContact1, " & _
                 "@fldCustomerContact2, @fldCustomerActive, @fldCustomerPoints, " & _
                 "@IsPosCustomer, @PosDiscountTypeID, @PosDiscountReasonID)"

                ' Create the command object and parameters
                Using cmdInsert As New SqlCommand(strSQL, scConnection)

                    ' Timeout for the insert; the identity query sets its own below.
                    cmdInsert.CommandTimeout = 60

                    ' Setup the parameters
                    cmdInsert.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerCode)
                    ' Row values are sent as the row holds them, so a DBNull in the row is stored
                    ' as NULL and no Nothing-to-DBNull mapping is done here.
                    cmdInsert.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerName)
                    cmdInsert.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerAddress)
                    cmdInsert.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerCity)
                    cmdInsert.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerState)
                    cmdInsert.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerPostcode)
                    cmdInsert.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerTel)
                    cmdInsert.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerFax)
                    cmdInsert.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerEmail)
                    cmdInsert.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerWeb)
                    cmdInsert.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerABN)
                    cmdInsert.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerContact1)
                    cmdInsert.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldCustomerContact2)
                    ' The bit and BigInt columns take the row's values directly, and a value
                    ' SqlClient cannot convert fails at execute time.
                    cmdInsert.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = drRow.Item(FieldNamefldCustomerActive)
                    cmdInsert.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldCustomerPoints)
                    cmdInsert.Parameters.Add("@IsPosCustomer", SqlDbType.Bit).Value = drRow.Item(FieldNameIsPosCustomer)
                    cmdInsert.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt).Value = drRow.Item(FieldNamePosDiscountTypeID)
                    cmdInsert.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt).Value = drRow.Item(FieldNamePosDiscountReasonID)

                    ' The identity query below depends on this insert having generated a value on
                    ' this same connection.
                    cmdInsert.ExecuteNonQuery()

                End Using

                ' Get the new ID
                Using cmdInsert As New SqlCommand("SELECT @@Identity", scConnection)
                    ' Runs on the same scConnection as the insert, as @@Identity reports only what
                    ' that session generated last.
                    cmdInsert.CommandTimeout = 60
                    ' The scalar is stored as returned, without the CLng used by the Insert
                    ' function, so the row receives the Decimal, or DBNull if no identity was
                    ' generated, and any conversion is left to the row's Item setter.
                    drRow.Item(FieldNamefldCustomerID) = cmdInsert.ExecuteScalar()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' Abort exceptions are traced and rethrown with their original stack trace.
                tcTrace.Exception(ex)
                Throw

            Catch ex As Exception
                ' Failures from the insert, the identity read or writing the key into drRow all
                ' reach this handler.
                tcTrace.Exception(ex)
                ' This message names InsertAutoKeys, unlike the other three routines, which all
                ' use the clsDbCustomer.Insert prefix; the original exception stays available as
                ' InnerException.
                Throw New ApplicationException("clsDbCustomer.InsertAutoKeys: Error inserting record to table ""Customer"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

#End Region

End Class
