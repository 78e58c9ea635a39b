' Writes one row into the SALES table through SqlClient, in three variants that share the same
' column list, a five-second command timeout and the same error handling. The Long-returning
' Insert and InsertAutoKeys let the database generate the key and then read it back with SELECT
' @@Identity on the same open connection. The first returns the key and the second stores it into
' the row's fldSaleID field. The Sub overload of Insert takes the key from the caller and reads
' nothing back. The two Insert overloads turn each empty Nullable or Nothing argument into
' DBNull.Value, while InsertAutoKeys copies values from a clsDrSALES row unchanged. Failures
' inside each Try are recorded on a TraceObject and rethrown wrapped in an ApplicationException,
' except a ThreadAbortException, which is rethrown as is.
Partial Public NotInheritable Class clsDbSALES

    ''' <summary>
    ''' Inserts a sale with a database-generated key and returns that key as a Long. Arguments typed
    ''' as Nullable or String map one-to-one to columns, and an empty Nullable or Nothing becomes
    ''' SQL NULL. dtfldSaleDateTime and lngfldCustomerID are plain value types, so they always carry
    ''' a value. Callers select this overload rather than the Sub one by its first argument: a Date
    ''' here, the sale ID Long there.
    ''' </summary>
    Friend Shared Function Insert(ByVal dtfldSaleDateTime As Date, ByVal shtfldOperatorCode As Short?, ByVal lngfldCustomerID As Long, ByVal decfldSaleMoneyReceived As Decimal?, ByVal lngfldDiscountResonID As Long?, ByVal lngfldDiscountTypeID As Long?, ByVal decfldSaleDiscount As Decimal?, ByVal strfldSaleInvoiceNumber As String, ByVal decfldSaleMarkDown As Decimal?, ByVal strfldSaleComputerName As String, ByVal blnfldSaledHold As Boolean?, ByVal strfldSaleHoldComment As String, ByVal lngfldSalesShiftID As Long?, ByVal decfldSaleGrandTotalEx As Decimal?, ByVal strfldSalePostcode As String, ByVal blnfldSaleComplete As Boolean?, ByVal strfldSaleInTender As String, ByVal decfldSaleTaxTotal As Decimal?) As Long

        ' The trace object is disposed when this Using ends, whether the function returns or
        ' throws, and it is handed any exception caught below before that exception propagates.
        Using tmrPeformance As New TraceObject   ' Start code execution timer

            ' Stays 0 until the identity query succeeds, and it is only ever returned on success
            ' because every Catch below rethrows.
            Dim lngReturnValue As Long

            ' The TraceObject is constructed outside this Try, so only failures from building,
            ' opening, executing and reading back are recorded and wrapped.
            Try

                ' fldSaleID is left out so the database supplies the key. Each @name here must be
                ' matched by exactly one Parameters.Add below, because SqlClient binds by name and
                ' not by position, so adding or removing a column means editing both places.
                Dim strSQL As String = _
                    "INSERT INTO [SALES] " & _
                    "([fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], " & _
                        "[fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], " & _
                        "[fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], " & _
                        "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal]) " & _
                    "VALUES " & _
                    "(@fldSaleDateTime, @fldOperatorCode, @fldCustomerID, @fldSaleMoneyReceived, @fldDiscountResonID, " & _
                        "@fldDiscountTypeID, @fldSaleDiscount, @fldSaleInvoiceNumber, @fldSaleMarkDown, @fldSaleComputerName, " & _
                        "@fldSaledHold, @fldSaleHoldComment, @fldSalesShiftID, @fldSaleGrandTotalEx, @fldSalePostcode, " & _
                        "@fldSaleComplete, @fldSaleInTender, @fldSaleTaxTotal)"

                ' A fresh connection is opened on each call from g_strConnectionString. The insert
                ' and the identity query must share it because @@Identity is tracked per session.
                Using cnThis As New SqlClient.SqlConnection(g_strConnectionString)

                    ' Open database connection.
                    cnThis.Open()

                    ' dtfldSaleDateTime is sent as SQL DATETIME, whose range starts in 1753, so an
                    ' unset Date (#1/1/0001#) fails with a SqlDateTime overflow when the command
                    ' executes, and the general Catch wraps it.
                    Using cmThis As New SqlClient.SqlCommand(strSQL, cnThis)

                        ' Five seconds instead of the SqlClient default of thirty; a slower insert
                        ' raises a SqlException that the general Catch wraps.
                        cmThis.CommandTimeout = 5

                        ' SQL command parameters used to prevent SQL injection
                        ' Parameter values that are not supplied will be set to DBNull.Value.

                        ' For fldSaleDateTime
                        cmThis.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = dtfldSaleDateTime

                        ' For fldOperatorCode [nullable]
                        If Not shtfldOperatorCode.HasValue Then
                            ' Assigning Nothing to Value would leave the parameter unsupplied and
                            ' the server would reject the whole command, so a missing value must
                            ' be DBNull.Value to store NULL.
                            cmThis.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = DBNull.Value
                        Else
                            ' On this branch HasValue is True, so the Short? boxes as its
                            ' underlying Short; for example 12 is sent as SMALLINT 12.
                            cmThis.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                        End If

                        ' For fldCustomerID
                        cmThis.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID

                        ' For fldSaleMoneyReceived [nullable]
                        If Not decfldSaleMoneyReceived.HasValue Then
                            ' When no amount is given the column gets NULL, not 0, so a stored 0
                            ' always means a caller-supplied zero.
                            cmThis.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = decfldSaleMoneyReceived
                        End If

                        ' For fldDiscountResonID [nullable]
                        If Not lngfldDiscountResonID.HasValue Then
                            cmThis.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
                        End If

                        ' For fldDiscountTypeID [nullable]
                        If Not lngfldDiscountTypeID.HasValue Then
                            cmThis.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
                        End If

                        ' For fldSaleDiscount [nullable]
                        If Not decfldSaleDiscount.HasValue Then
                            cmThis.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = decfldSaleDiscount
                        End If

                        ' For fldSaleInvoiceNumber [nullable]
                        If strfldSaleInvoiceNumber Is Nothing Then
                            ' Only Nothing becomes NULL; a zero-length string fails the Is Nothing
                            ' test and is stored as an empty VARCHAR, so callers wanting NULL must
                            ' pass Nothing.
                            cmThis.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            ' No Size is set on VarChar parameters, so SqlClient takes the size
                            ' from the string's length at execution.
                            cmThis.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = strfldSaleInvoiceNumber
                        End If

                        ' For fldSaleMarkDown [nullable]
                        If Not decfldSaleMarkDown.HasValue Then
                            cmThis.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = decfldSaleMarkDown
                        End If

                        ' For fldSaleComputerName [nullable]
                        If strfldSaleComputerName Is Nothing Then
                            cmThis.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = strfldSaleComputerName
                        End If

                        ' For fldSaledHold [nullable]
                        If Not blnfldSaledHold.HasValue Then
                            ' Bit columns get three states from Boolean?: True is sent as 1, False
                            ' as 0 and an empty value as NULL.
                            cmThis.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = blnfldSaledHold
                        End If

                        ' For fldSaleHoldComment [nullable]
                        If strfldSaleHoldComment Is Nothing Then
                            cmThis.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = strfldSaleHoldComment
                        End If

                        ' For fldSalesShiftID [nullable]
                        If Not lngfldSalesShiftID.HasValue Then
                            cmThis.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                        End If

                        ' For fldSaleGrandTotalEx [nullable]
                        If Not decfldSaleGrandTotalEx.HasValue Then
                            cmThis.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = decfldSaleGrandTotalEx
                        End If

                        ' For fldSalePostcode [nullable]
                        If strfldSalePostcode Is Nothing Then
                            cmThis.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = strfldSalePostcode
                        End If

                        ' For fldSaleComplete [nullable]
                        If Not blnfldSaleComplete.HasValue Then
                            cmThis.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = blnfldSaleComplete
                        End If

                        ' For fldSaleInTender [nullable]
                        If strfldSaleInTender Is Nothing Then
                            cmThis.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = strfldSaleInTender
                        End If

                        ' For fldSaleTaxTotal [nullable]
                        If Not decfldSaleTaxTotal.HasValue Then
                            ' This is the eighteenth and last parameter, matching the eighteen
                            ' names in the VALUES list.
                            cmThis.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = decfldSaleTaxTotal
                        End If

                        ' The rows-affected count is ignored; a failed insert shows up only as an
                        ' exception, and then the identity query below is never reached.
                        cmThis.ExecuteNonQuery()

                    End Using

                    ' Runs only after the insert succeeded and on the same connection. @@Identity
                    ' returns the last identity value generated in this session, so this query
                    ' must come after ExecuteNonQuery and before Close.
                    Using cmThis As New SqlClient.SqlCommand("SELECT @@Identity", cnThis)

                        cmThis.CommandTimeout = 5

                        ' @@Identity comes back as a numeric value that CLng narrows to Long. If
                        ' ExecuteScalar returns DBNull, CLng throws InvalidCastException, which
                        ' the caller receives wrapped in an ApplicationException.
                        lngReturnValue = CLng(cmThis.ExecuteScalar)

                    End Using

                    ' The enclosing Using disposes the connection on every path, so an exception
                    ' thrown before this line still releases it.
                    cnThis.Close()

                End Using

            Catch er As System.Threading.ThreadAbortException

                ' Caught ahead of the general Exception clause so an aborting thread is recorded
                ' but not wrapped; the runtime re-raises a ThreadAbortException at the end of the
                ' Catch in any case.
                tmrPeformance.Exception(er)

                ' A bare Throw keeps the original exception and its stack trace.
                Throw

            Catch ex As Exception

                ' The trace receives the original exception, while callers only see the wrapper
                ' built on the next line.
                tmrPeformance.Exception(ex)

                ' Wraps every other failure, including SqlException from timeouts or constraint
                ' errors, InvalidCastException from CLng and date overflow. The message is the
                ' method and table name followed by the inner message, and the original stays
                ' reachable as InnerException.
                Throw New ApplicationException("clsDbSALES.Insert: Error inserting record to table ""SALES"": " & ex.Message, ex)

            End Try

            ' Reached only when no exception occurred; the trace's Using is left after the return
            ' value has been evaluated.
            Return lngReturnValue

        End Using  ' Stop code execution timer

    End Function


    ''' <summary>
    ''' Inserts a sale whose fldSaleID the caller supplies, so no identity query runs and nothing is
    ''' returned. The other arguments follow the same NULL rules as the function overload. Any
    ''' server-side rejection of the supplied key surfaces as the wrapped ApplicationException.
    ''' </summary>
    Friend Shared Sub Insert(ByVal lngfldSaleID As Long, ByVal dtfldSaleDateTime As Date, ByVal shtfldOperatorCode As Short?, ByVal lngfldCustomerID As Long, ByVal decfldSaleMoneyReceived As Decimal?, ByVal lngfldDiscountResonID As Long?, ByVal lngfldDiscountTypeID As Long?, ByVal decfldSaleDiscount As Decimal?, ByVal strfldSaleInvoiceNumber As String, ByVal decfldSaleMarkDown As Decimal?, ByVal strfldSaleComputerName As String, ByVal blnfldSaledHold As Boolean?, ByVal strfldSaleHoldComment As String, ByVal lngfldSalesShiftID As Long?, ByVal decfldSaleGrandTotalEx As Decimal?, ByVal strfldSalePostcode As String, ByVal blnfldSaleComplete As Boolean?, ByVal strfldSaleInTender As String, ByVal decfldSaleTaxTotal As Decimal?)

        Using tmrPeformance As New TraceObject   ' Start code execution timer

            Try

                ' This is the function overload's statement with fldSaleID added in first
                ' position, nineteen columns in all; the three SQL lists in this class must stay
                ' in step when the table changes.
                Dim strSQL As String = _
                    "INSERT INTO [SALES] " & _
                    "([fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], " & _
                        "[fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], " & _
                        "[fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], " & _
                        "[fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal]) " & _
                    "VALUES " & _
                    "(@fldSaleID, @fldSaleDateTime, @fldOperatorCode, @fldCustomerID, @fldSaleMoneyReceived, " & _
                        "@fldDiscountResonID, @fldDiscountTypeID, @fldSaleDiscount, @fldSaleInvoiceNumber, @fldSaleMarkDown, " & _
                        "@fldSaleComputerName, @fldSaledHold, @fldSaleHoldComment, @fldSalesShiftID, @fldSaleGrandTotalEx, " & _
                        "@fldSalePostcode, @fldSaleComplete, @fldSaleInTender, @fldSaleTaxTotal)"

                ' Only one command runs on this connection, since the key is already known to the
                ' caller.
                Using cnThis As New SqlClient.SqlConnection(g_strConnectionString)

                    ' Open database connection.
                    cnThis.Open()

                    ' lngfldSaleID, lngfldCustomerID and dtfldSaleDateTime are plain value types,
                    ' so they have no DBNull branch and are always sent, 0 included if the caller
                    ' passes 0.
                    Using cmThis As New SqlClient.SqlCommand(strSQL, cnThis)

                        ' The same five-second limit as the other two inserts.
                        cmThis.CommandTimeout = 5

                        ' SQL command parameters used to prevent SQL injection
                        ' Parameter values that are not supplied will be set to DBNull.Value.

                        ' For fldSaleID
                        cmThis.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID

                        ' For fldSaleDateTime
                        cmThis.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = dtfldSaleDateTime

                        ' For fldOperatorCode [nullable]
                        If Not shtfldOperatorCode.HasValue Then
                            cmThis.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                        End If

                        ' For fldCustomerID
                        cmThis.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID

                        ' For fldSaleMoneyReceived [nullable]
                        If Not decfldSaleMoneyReceived.HasValue Then
                            cmThis.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = decfldSaleMoneyReceived
                        End If

                        ' For fldDiscountResonID [nullable]
                        If Not lngfldDiscountResonID.HasValue Then
                            cmThis.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
                        End If

                        ' For fldDiscountTypeID [nullable]
                        If Not lngfldDiscountTypeID.HasValue Then
                            cmThis.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
                        End If

                        ' For fldSaleDiscount [nullable]
                        If Not decfldSaleDiscount.HasValue Then
                            cmThis.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = decfldSaleDiscount
                        End If

                        ' For fldSaleInvoiceNumber [nullable]
                        If strfldSaleInvoiceNumber Is Nothing Then
                            ' As in the function overload, only Nothing becomes NULL for VarChar
                            ' columns; an empty string is stored as an empty value.
                            cmThis.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = strfldSaleInvoiceNumber
                        End If

                        ' For fldSaleMarkDown [nullable]
                        If Not decfldSaleMarkDown.HasValue Then
                            cmThis.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = decfldSaleMarkDown
                        End If

                        ' For fldSaleComputerName [nullable]
                        If strfldSaleComputerName Is Nothing Then
                            cmThis.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = strfldSaleComputerName
                        End If

                        ' For fldSaledHold [nullable]
                        If Not blnfldSaledHold.HasValue Then
                            cmThis.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = blnfldSaledHold
                        End If

                        ' For fldSaleHoldComment [nullable]
                        If strfldSaleHoldComment Is Nothing Then
                            cmThis.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = strfldSaleHoldComment
                        End If

                        ' For fldSalesShiftID [nullable]
                        If Not lngfldSalesShiftID.HasValue Then
                            cmThis.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                        End If

                        ' For fldSaleGrandTotalEx [nullable]
                        If Not decfldSaleGrandTotalEx.HasValue Then
                            cmThis.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = decfldSaleGrandTotalEx
                        End If

                        ' For fldSalePostcode [nullable]
                        If strfldSalePostcode Is Nothing Then
                            cmThis.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = strfldSalePostcode
                        End If

                        ' For fldSaleComplete [nullable]
                        If Not blnfldSaleComplete.HasValue Then
                            cmThis.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = blnfldSaleComplete
                        End If

                        ' For fldSaleInTender [nullable]
                        If strfldSaleInTender Is Nothing Then
                            cmThis.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmThis.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = strfldSaleInTender
                        End If

                        ' For fldSaleTaxTotal [nullable]
                        If Not decfldSaleTaxTotal.HasValue Then
                            cmThis.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = DBNull.Value
                        Else
                            ' The nineteenth parameter; together with @fldSaleID every name in the
                            ' VALUES list is now supplied.
                            cmThis.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = decfldSaleTaxTotal
                        End If

                        ' Nothing is read back afterwards, so the rows-affected count and any
                        ' generated values are discarded.
                        cmThis.ExecuteNonQuery()

                    End Using

                    ' The Using still disposes the connection if ExecuteNonQuery throws and this
                    ' line is skipped.
                    cnThis.Close()

                End Using

            Catch er As System.Threading.ThreadAbortException

                tmrPeformance.Exception(er)

                ' The ThreadAbortException is rethrown unchanged, as in the function overload.
                Throw

            Catch ex As Exception

                tmrPeformance.Exception(ex)

                ' The text is identical to the function overload's message, so the wrapper's stack
                ' trace, not its message, tells the two overloads apart.
                Throw New ApplicationException("clsDbSALES.Insert: Error inserting record to table ""SALES"": " & ex.Message, ex)

            End Try

        End Using  ' Stop code execution timer

    End Sub


    ''' <summary>
    ''' Inserts the values held in a clsDrSALES row and lets the database generate the key.
    ''' Afterwards it writes that key into drRow's fldSaleID field. Each column is read through the
    ''' matching clsDbSALES.FieldName constant, so a renamed field must be changed there as well.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDbSALES.clsDrSALES)

        Using tmrPeformance As New TraceObject   ' Start code execution timer
            Try

                ' These are the same eighteen columns as the function overload; fldSaleID is
                ' excluded because it is filled from the identity after the insert.
                Dim strSQL As String = _
                    "INSERT INTO [SALES] " & _
                    "([fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], " & _
                        "[fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], " & _
                        "[fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], " & _
                        "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal]) " & _
                    "VALUES " & _
                    "(@fldSaleDateTime, @fldOperatorCode, @fldCustomerID, @fldSaleMoneyReceived, @fldDiscountResonID, " & _
                        "@fldDiscountTypeID, @fldSaleDiscount, @fldSaleInvoiceNumber, @fldSaleMarkDown, @fldSaleComputerName, " & _
                        "@fldSaledHold, @fldSaleHoldComment, @fldSalesShiftID, @fldSaleGrandTotalEx, @fldSalePostcode, " & _
                        "@fldSaleComplete, @fldSaleInTender, @fldSaleTaxTotal)"

                Using cnThis As New SqlClient.SqlConnection(g_strConnectionString)

                    ' Open database connection.
                    cnThis.Open()

                    ' Unlike the Insert overloads, there is no HasValue or Is Nothing test here.
                    ' Each value read from the row is assigned directly, so an absent field must
                    ' already hold DBNull.Value to be stored as NULL; a value of Nothing would
                    ' leave that parameter unsupplied and the command would be rejected.
                    Using cmThis As New SqlClient.SqlCommand(strSQL, cnThis)

                        ' The same five-second limit applies to both the insert and the identity
                        ' query.
                        cmThis.CommandTimeout = 5

                        ' SQL command parameters used to prevent SQL injection

                        ' For fldSaleDateTime
                        cmThis.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = drRow(clsDbSALES.FieldNamefldSaleDateTime)

                        ' For fldOperatorCode [nullable]
                        cmThis.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(clsDbSALES.FieldNamefldOperatorCode)

                        ' For fldCustomerID
                        cmThis.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = drRow(clsDbSALES.FieldNamefldCustomerID)

                        ' For fldSaleMoneyReceived [nullable]
                        cmThis.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = drRow(clsDbSALES.FieldNamefldSaleMoneyReceived)

                        ' For fldDiscountResonID [nullable]
                        cmThis.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow(clsDbSALES.FieldNamefldDiscountResonID)

                        ' For fldDiscountTypeID [nullable]
                        cmThis.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = drRow(clsDbSALES.FieldNamefldDiscountTypeID)

                        ' For fldSaleDiscount [nullable]
                        cmThis.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = drRow(clsDbSALES.FieldNamefldSaleDiscount)

                        ' For fldSaleInvoiceNumber [nullable]
                        cmThis.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = drRow(clsDbSALES.FieldNamefldSaleInvoiceNumber)

                        ' For fldSaleMarkDown [nullable]
                        cmThis.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = drRow(clsDbSALES.FieldNamefldSaleMarkDown)

                        ' For fldSaleComputerName [nullable]
                        cmThis.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = drRow(clsDbSALES.FieldNamefldSaleComputerName)

                        ' For fldSaledHold [nullable]
                        cmThis.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = drRow(clsDbSALES.FieldNamefldSaledHold)

                        ' For fldSaleHoldComment [nullable]
                        cmThis.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = drRow(clsDbSALES.FieldNamefldSaleHoldComment)

                        ' For fldSalesShiftID [nullable]
                        cmThis.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(clsDbSALES.FieldNamefldSalesShiftID)

                        ' For fldSaleGrandTotalEx [nullable]
                        cmThis.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = drRow(clsDbSALES.FieldNamefldSaleGrandTotalEx)

                        ' For fldSalePostcode [nullable]
                        cmThis.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = drRow(clsDbSALES.FieldNamefldSalePostcode)

                        ' For fldSaleComplete [nullable]
                        cmThis.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = drRow(clsDbSALES.FieldNamefldSaleComplete)

                        ' For fldSaleInTender [nullable]
                        cmThis.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = drRow(clsDbSALES.FieldNamefldSaleInTender)

                        ' For fldSaleTaxTotal [nullable]
                        cmThis.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = drRow(clsDbSALES.FieldNamefldSaleTaxTotal)

                        ' A row value that cannot be converted to its parameter's SqlDbType, such
                        ' as text in a BigInt field, fails here when the command executes, not
                        ' when the parameter was added.
                        cmThis.ExecuteNonQuery()

                    End Using

                    ' It must follow the insert on the same connection, for the same session
                    ' reason as in the function overload.
                    Using cmThis As New SqlClient.SqlCommand("SELECT @@Identity", cnThis)

                        cmThis.CommandTimeout = 5

                        ' The object from ExecuteScalar is stored without CLng, so the row
                        ' receives @@Identity's value as SqlClient returns it (a Decimal) or
                        ' DBNull; any conversion is left to the row's indexer.
                        drRow(clsDbSALES.FieldNamefldSaleID) = cmThis.ExecuteScalar

                    End Using

                    ' If the key assignment above throws, this Close is skipped, but the Using
                    ' still disposes the connection.
                    cnThis.Close()

                End Using

            Catch er As System.Threading.ThreadAbortException

                tmrPeformance.Exception(er)

                ' This rethrow keeps the abort unchanged; it is recorded but never wrapped.
                Throw

            Catch ex As Exception

                tmrPeformance.Exception(ex)

                ' The message names InsertAutoKeys, which tells these failures apart from those of
                ' the two Insert overloads.
                Throw New ApplicationException("clsDbSALES.InsertAutoKeys: Error inserting record to table ""SALES"": " & ex.Message, ex)

            End Try

        End Using  ' Stop code execution timer

    End Sub


End Class
