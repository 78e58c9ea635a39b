' Writes one row to the Sales table in three ways: from a typed data row with the key left to the
' database, from a data row carrying its own key, or from separate arguments on a caller's
' connection. Each method builds one parameterised INSERT over the same twenty-five data columns,
' with fldSaleID added in the manual-key form. Each method binds every value with an explicit
' SqlDbType and a 60-second timeout. The auto-key paths then read SELECT @@Identity on the same
' connection, because that value is per session. All three report failures to a
' modPerformance.TraceObject, rethrow thread aborts unchanged and wrap other errors in an
' ApplicationException.
Partial Public NotInheritable Class clsDbSales

#Region " Field name constants "

#End Region 'Field name constants

#Region " Insert methods "

    ''' <summary>
    ''' Inserts the values held in drRow and then stores the identity the database generated into
    ''' the row's fldSaleID item, so after a successful call the caller's row carries its new key.
    ''' Values are copied from the row as they are, so a row item already holding DBNull is sent as
    ''' SQL NULL without any conversion here. The method opens and closes its own connection and
    ''' does not use any connection the caller holds.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDbSales.clsDrSales)
        ' The trace object lives for the whole method, so the Using block disposes it on every
        ' exit, including when one of the Throw statements below leaves the method.
        Using objSessionControl As New modPerformance.TraceObject
            ' add the record
            Dim strCmd As String = _
                "INSERT INTO [Sales] (" & _
                "[fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " & _
                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], " & _
                "[fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " & _
                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID]" & _
                ") VALUES (" & _
                "@fldSaleDateTime, @fldOperatorCode, @fldCustomerID, @fldSaleMoneyReceived, @fldDiscountResonID, @fldDiscountTypeID, " & _
                "@fldSaleDiscount, @fldSaleInvoiceNumber, @fldSaleMarkDown, @fldSaleComputerName, @fldSalesShiftID, @fldSaleGrandTotalEx, " & _
                "@fldSaleHoldComment, @fldSaledHold, @fldSalePostcode, @fldSaleComplete, @fldSaleInTender, @fldSaleTaxTotal, " & _
                "@fldSaleExported, @SaleNotes, @SaleInTenderTimestampUtc, @TableID, @LoyaltyCardID, @LastExportError, @SmsOrderID" & _
                ")"

            ' Both catch blocks below cover opening the connection, binding parameters, the insert
            ' and the identity read, so a failure at any of these steps is reported the same way.
            Try
                ' execute SQL command

                Using cnConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' The connection must stay open until the identity read below has run, because
                    ' @@Identity returns the last identity value produced in this session.
                    cnConnection.Open()

                    Using cmCommand As New SqlClient.SqlCommand(strCmd, cnConnection)
                        ' Sixty seconds applies only to this command; the identity query sets its
                        ' own timeout separately.
                        cmCommand.CommandTimeout = 60
                        ' Each parameter is added with an explicit SqlDbType and no size, so the
                        ' provider takes the length of the string parameters from the value.
                        ' fldSaleDateTime uses DateTime, which holds about 1/300 second precision,
                        ' whereas the UTC tender timestamp further down uses DateTime2 and keeps
                        ' finer fractions.
                        cmCommand.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = drRow.Item(FieldNamefldSaleDateTime)
                        cmCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow.Item(FieldNamefldOperatorCode)
                        cmCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldCustomerID)
                        cmCommand.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = drRow.Item(FieldNamefldSaleMoneyReceived)
                        cmCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldDiscountResonID)
                        cmCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldDiscountTypeID)
                        cmCommand.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = drRow.Item(FieldNamefldSaleDiscount)
                        ' VarChar parameters send text as non-Unicode, so characters outside the
                        ' database code page can be altered on the way; of the text columns, only
                        ' LastExportError is sent as NVarChar.
                        cmCommand.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSaleInvoiceNumber)
                        cmCommand.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = drRow.Item(FieldNamefldSaleMarkDown)
                        cmCommand.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSaleComputerName)
                        cmCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldSalesShiftID)
                        cmCommand.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = drRow.Item(FieldNamefldSaleGrandTotalEx)
                        cmCommand.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSaleHoldComment)
                        ' Bit parameters take the row's Boolean directly; a DBNull item stays NULL
                        ' rather than becoming False.
                        cmCommand.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = drRow.Item(FieldNamefldSaledHold)
                        cmCommand.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSalePostcode)
                        cmCommand.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = drRow.Item(FieldNamefldSaleComplete)
                        cmCommand.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSaleInTender)
                        cmCommand.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = drRow.Item(FieldNamefldSaleTaxTotal)
                        cmCommand.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = drRow.Item(FieldNamefldSaleExported)
                        cmCommand.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = drRow.Item(FieldNameSaleNotes)
                        cmCommand.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = drRow.Item(FieldNameSaleInTenderTimestampUtc)
                        cmCommand.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNameTableID)
                        cmCommand.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNameLoyaltyCardID)
                        cmCommand.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = drRow.Item(FieldNameLastExportError)
                        cmCommand.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = drRow.Item(FieldNameSmsOrderID)
                        ' The affected-row count returned by ExecuteNonQuery is ignored; success
                        ' is judged only by the absence of an exception.
                        cmCommand.ExecuteNonQuery()
                    End Using

                    ' get autokey value

                    Using cmAutoKey As New SqlClient.SqlCommand("SELECT @@Identity", cnConnection)
                        ' The identity read is a separate command but shares cnConnection, so the
                        ' value it returns comes from the insert just run on this session.
                        cmAutoKey.CommandTimeout = 60
                        ' SQL Server types @@Identity as numeric, so ExecuteScalar yields a
                        ' Decimal, e.g. 1042D for a new row given identity 1042; any conversion to
                        ' the key column's type is left to the row item's setter.
                        drRow.Item(FieldNamefldSaleID) = cmAutoKey.ExecuteScalar()
                    End Using

                    ' Closing is explicit here; if an exception skips this line, the Using block
                    ' still disposes the connection.
                    cnConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown with a bare Throw, which keeps its type
                ' and stack trace, so it is not wrapped into the ApplicationException below.
                objSessionControl.Exception(ex)
                Throw

            Catch ex As Exception
                objSessionControl.Exception(ex)
                ' The new message puts the method name in front of the original text, e.g. a
                ' timeout becomes the fixed prefix followed by the provider's timeout message, and
                ' the original exception stays available as InnerException.
                Throw New ApplicationException("clsDbSales.InsertAutoKeys: Error inserting record to table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts drRow with its own fldSaleID value instead of letting the table generate one,
    ''' switching IDENTITY_INSERT on before the insert and off after it in a single batch. SQL
    ''' Server allows only one table per session to have IDENTITY_INSERT on at a time, and the
    ''' closing SET turns it off again on this session. Unlike InsertAutoKeys, nothing is read back,
    ''' since the key comes from the caller.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDbSales.clsDrSales)
        ' The trace object wraps the whole method, so it is disposed on normal return and on every
        ' rethrow below.
        Using objSessionControl As New modPerformance.TraceObject
            ' add the record
            Dim strCmd As String = _
                "SET IDENTITY_INSERT [Sales] ON; " & _
                "INSERT INTO [Sales] (" & _
                "[fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " & _
                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], " & _
                "[fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " & _
                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID]" & _
                ") VALUES (" & _
                "@fldSaleID, @fldSaleDateTime, @fldOperatorCode, @fldCustomerID, @fldSaleMoneyReceived, @fldDiscountResonID, @fldDiscountTypeID, " & _
                "@fldSaleDiscount, @fldSaleInvoiceNumber, @fldSaleMarkDown, @fldSaleComputerName, @fldSalesShiftID, @fldSaleGrandTotalEx, " & _
                "@fldSaleHoldComment, @fldSaledHold, @fldSalePostcode, @fldSaleComplete, @fldSaleInTender, @fldSaleTaxTotal, " & _
                "@fldSaleExported, @SaleNotes, @SaleInTenderTimestampUtc, @TableID, @LoyaltyCardID, @LastExportError, @SmsOrderID" & _
                "); " & _
                "SET IDENTITY_INSERT [Sales] OFF"

            Try
                ' execute SQL command

                Using cnConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' The connection is opened here and used only by this one batch, so the
                    ' IDENTITY_INSERT setting is never applied to a connection the caller owns.
                    cnConnection.Open()

                    Using cmCommand As New SqlClient.SqlCommand(strCmd, cnConnection)
                        ' The timeout covers the whole batch, both SET statements and the insert
                        ' together.
                        cmCommand.CommandTimeout = 60
                        ' fldSaleID is the only parameter added beyond those of InsertAutoKeys; it
                        ' is bound as BigInt from the row's key item. Each parameter list must
                        ' stay in step with the column list in its SQL text.
                        cmCommand.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldSaleID)
                        cmCommand.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = drRow.Item(FieldNamefldSaleDateTime)
                        cmCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow.Item(FieldNamefldOperatorCode)
                        cmCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldCustomerID)
                        cmCommand.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = drRow.Item(FieldNamefldSaleMoneyReceived)
                        cmCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldDiscountResonID)
                        cmCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldDiscountTypeID)
                        cmCommand.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = drRow.Item(FieldNamefldSaleDiscount)
                        cmCommand.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSaleInvoiceNumber)
                        cmCommand.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = drRow.Item(FieldNamefldSaleMarkDown)
                        cmCommand.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSaleComputerName)
                        cmCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldSalesShiftID)
                        cmCommand.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = drRow.Item(FieldNamefldSaleGrandTotalEx)
                        cmCommand.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSaleHoldComment)
                        cmCommand.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = drRow.Item(FieldNamefldSaledHold)
                        cmCommand.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSalePostcode)
                        cmCommand.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = drRow.Item(FieldNamefldSaleComplete)
                        cmCommand.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSaleInTender)
                        cmCommand.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = drRow.Item(FieldNamefldSaleTaxTotal)
                        cmCommand.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = drRow.Item(FieldNamefldSaleExported)
                        cmCommand.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = drRow.Item(FieldNameSaleNotes)
                        cmCommand.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = drRow.Item(FieldNameSaleInTenderTimestampUtc)
                        cmCommand.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNameTableID)
                        cmCommand.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNameLoyaltyCardID)
                        cmCommand.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = drRow.Item(FieldNameLastExportError)
                        cmCommand.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = drRow.Item(FieldNameSmsOrderID)
                        ' The SET statements and the INSERT run as one batch in one
                        ' ExecuteNonQuery, so the identity setting and the explicit key reach the
                        ' server together.
                        cmCommand.ExecuteNonQuery()
                    End Using

                    cnConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objSessionControl.Exception(ex)
                ' As in InsertAutoKeys, a thread abort is logged and passes through unwrapped.
                Throw

            Catch ex As Exception
                objSessionControl.Exception(ex)
                ' Other errors are logged and wrapped, with the original exception kept as
                ' InnerException for the caller.
                Throw New ApplicationException("clsDbSales.Insert: Error inserting record to table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Function Insert( _
     ByVal scConnection As SqlClient.SqlConnection, _
     ByVal dtfldSaleDateTime As DateTime, _
     ByVal shtfldOperatorCode As Nullable(Of Short), _
     ByVal lngfldCustomerID As Long, _
     ByVal decfldSaleMoneyReceived As Decimal, _
     ByVal lngfldDiscountResonID As Nullable(Of Long), _
     ByVal lngfldDiscountTypeID As Nullable(Of Long), _
     ByVal decfldSaleDiscount As Nullable(Of Decimal), _
     ByVal strfldSaleInvoiceNumber As String, _
     ByVal decfldSaleMarkDown As Nullable(Of Decimal), _
     ByVal strfldSaleComputerName As String, _
     ByVal lngfldSalesShiftID As Nullable(Of Long), _
     ByVal decfldSaleGrandTotalEx As Nullable(Of Decimal), _
     ByVal strfldSaleHoldComment As String, _
     ByVal blnfldSaledHold As Nullable(Of Boolean), _
     ByVal strfldSalePostcode As String, _
     ByVal blnfldSaleComplete As Nullable(Of Boolean), _
     ByVal strfldSaleInTender As String, _
     ByVal decfldSaleTaxTotal As Nullable(Of Decimal), _
     ByVal blnfldSaleExported As Nullable(Of Boolean), _
     ByVal strSaleNotes As String, _
     ByVal dtSaleInTenderTimestampUtc As Nullable(Of DateTime), _
     ByVal guidTableID As Nullable(Of Guid), _
     ByVal guidLoyaltyCardID As Nullable(Of Guid), _
     ByVal strLastExportError As String, _
      ByVal intSmsOrderID As Nullable(Of Integer) _
    ) As Long
        Using objSessionControl As New modPerformance.TraceObject
            ' Stays 0 until the identity read succeeds. It is only returned when no exception was
            ' raised, so a caller never receives this 0.
            Dim lngNewID As Long
            ' add the record
            Dim strCmd As String = _
                "INSERT INTO [Sales] (" & _
                "[fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " & _
                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], " & _
                "[fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " & _
                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID]" & _
                ") VALUES (" & _
                "@fldSaleDateTime, @fldOperatorCode, @fldCustomerID, @fldSaleMoneyReceived, @fldDiscountResonID, @fldDiscountTypeID, " & _
                "@fldSaleDiscount, @fldSaleInvoiceNumber, @fldSaleMarkDown, @fldSaleComputerName, @fldSalesShiftID, @fldSaleGrandTotalEx, " & _
                "@fldSaleHoldComment, @fldSaledHold, @fldSalePostcode, @fldSaleComplete, @fldSaleInTender, @fldSaleTaxTotal, " & _
                "@fldSaleExported, @SaleNotes, @SaleInTenderTimestampUtc, @TableID, @LoyaltyCardID, @LastExportError, @SmsOrderID" & _
                ")"

            ' Unlike the row-based methods, the catch blocks here do nothing with scConnection; it
            ' is left to the caller in whatever state the failure produced.
            Try
                ' execute SQL command

                Using cmCommand As New SqlClient.SqlCommand(strCmd, scConnection)
                    ' The command is disposed at End Using, but the connection it used is not.
                    cmCommand.CommandTimeout = 60
                    ' The sale time, customer and money received are non-nullable arguments, so
                    ' they are always sent as values and never as NULL.
                    cmCommand.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = dtfldSaleDateTime
                    ' Each nullable argument follows the same pattern: without a value
                    ' DBNull.Value is bound, otherwise the Nullable is boxed to its underlying
                    ' value. For example, shtfldOperatorCode = Nothing sends NULL, while 7 sends
                    ' the SmallInt 7.
                    If Not shtfldOperatorCode.HasValue Then
                        cmCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = System.DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    End If
                    cmCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
                    cmCommand.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = decfldSaleMoneyReceived
                    If Not lngfldDiscountResonID.HasValue Then
                        cmCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = System.DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
                    End If
                    If Not lngfldDiscountTypeID.HasValue Then
                        cmCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = System.DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
                    End If
                    If Not decfldSaleDiscount.HasValue Then
                        cmCommand.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = System.DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = decfldSaleDiscount
                    End If
                    ' String arguments are tested with Is Nothing, not for emptiness, so
                    ' strfldSaleInvoiceNumber = "" stores an empty string and only Nothing stores
                    ' NULL.
                    If strfldSaleInvoiceNumber Is Nothing Then
                        cmCommand.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = strfldSaleInvoiceNumber
                    End If
                    If Not decfldSaleMarkDown.HasValue Then
                        cmCommand.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = System.DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = decfldSaleMarkDown
                    End If
                    If strfldSaleComputerName Is Nothing Then
                        cmCommand.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = strfldSaleComputerName
                    End If
                    If Not lngfldSalesShiftID.HasValue Then
                        cmCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = System.DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                    End If
                    If Not decfldSaleGrandTotalEx.HasValue Then
                        cmCommand.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = System.DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = decfldSaleGrandTotalEx
                    End If
                    If strfldSaleHoldComment Is Nothing Then
                        cmCommand.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = strfldSaleHoldComment
                    End If
                    If Not blnfldSaledHold.HasValue Then
                        cmCommand.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = System.DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = blnfldSaledHold
                    End If
                    If strfldSalePostcode Is Nothing Then
                        cmCommand.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = strfldSalePostcode
                    End If
                    If Not blnfldSaleComplete.HasValue Then
                        cmCommand.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = System.DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = blnfldSaleComplete
                    End If
                    If strfldSaleInTender Is Nothing Then
                        cmCommand.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = strfldSaleInTender
                    End If
                    If Not decfldSaleTaxTotal.HasValue Then
                        cmCommand.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = System.DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = decfldSaleTaxTotal
                    End If
                    If Not blnfldSaleExported.HasValue Then
                        cmCommand.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = System.DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = blnfldSaleExported
                    End If
                    If strSaleNotes Is Nothing Then
                        cmCommand.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = strSaleNotes
                    End If
                    ' The timestamp is sent as passed; the method neither checks the value's Kind
                    ' nor shifts it to UTC.
                    If Not dtSaleInTenderTimestampUtc.HasValue Then
                        cmCommand.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = System.DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = dtSaleInTenderTimestampUtc
                    End If
                    If Not guidTableID.HasValue Then
                        cmCommand.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = System.DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = guidTableID
                    End If
                    If Not guidLoyaltyCardID.HasValue Then
                        cmCommand.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = System.DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = guidLoyaltyCardID
                    End If
                    If strLastExportError Is Nothing Then
                        cmCommand.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = strLastExportError
                    End If
                    ' SmsOrderID is bound as Int, four bytes, unlike the BigInt IDs above, so its
                    ' Nullable(Of Integer) matches the parameter type exactly.
                    If Not intSmsOrderID.HasValue Then
                        cmCommand.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = System.DBNull.Value
                    Else
                        cmCommand.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = intSmsOrderID
                    End If
                    ' As in the row-based methods, the affected-row count is discarded.
                    cmCommand.ExecuteNonQuery()
                End Using

                ' get autokey value

                Using cmAutoKey As New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
                    ' Reading @@Identity on scConnection ties the value to this session; the read
                    ' follows the insert directly, with no other statement of this method in
                    ' between.
                    cmAutoKey.CommandTimeout = 60
                    ' CLng converts the numeric result, e.g. Decimal 1042 becomes 1042L. If the
                    ' scalar were DBNull, CLng would throw, and the general catch below would wrap
                    ' that error.
                    lngNewID = CLng(cmAutoKey.ExecuteScalar())
                End Using

            Catch ex As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown as is, matching the row-based methods.
                objSessionControl.Exception(ex)
                Throw

            Catch ex As Exception
                ' Any other failure, including one from the identity read or its conversion, is
                ' logged and wrapped, so no partial result is returned.
                objSessionControl.Exception(ex)
                Throw New ApplicationException("clsDbSales.Insert: Error inserting record to table ""Sales"": " & ex.Message, ex)
            End Try

            ' Reached only after both commands succeed, so the value returned is the key read from
            ' @@Identity.
            Return lngNewID
        End Using
    End Function
#End Region 'Insert methods

End Class
