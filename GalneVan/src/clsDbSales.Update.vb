' Writes changes to one row of the Sales table, matched by fldSaleID, through four Update
' overloads that each run a parameterized UPDATE with a 60-second timeout. Two overloads take a
' clsDrSales row and copy its columns into parameters. One takes each column as a typed argument
' and turns missing values into DBNull. One takes only the SqlParameter objects to change and
' builds the SET list from their names. The row-only and SqlParameter overloads open and dispose
' their own connection from g_strConnectionString, while the other two use a connection the caller
' supplies and leave it open. Every overload passes a failure to a TraceObject and wraps it in an
' ApplicationException, except a thread abort, which is rethrown unchanged.
Option Strict On
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient
Imports System.Reflection

Partial Public NotInheritable Class clsDbSales

    '''<summary>Updates a record in the "Sales" table.</summary>
    Friend Shared Sub Update(ByVal drRow As clsDbSales.clsDrSales)
        ' The trace object is disposed when the method leaves, whether it returns normally or
        ' through one of the rethrows below.
        Using objPT As New TraceObject
            Try
                ' The SET list names 25 columns and leaves none out, so each call overwrites all
                ' of them from the row. The row must therefore carry current values even for
                ' columns the caller did not mean to change. fldSaleID appears only in WHERE to
                ' select the row.
                Dim strSQL As String = "UPDATE [Sales] SET " & _
                    "[fldSaleDateTime] = @fldSaleDateTime" & _
                    ", [fldOperatorCode] = @fldOperatorCode" & _
                    ", [fldCustomerID] = @fldCustomerID" & _
                    ", [fldSaleMoneyReceived] = @fldSaleMoneyReceived" & _
                    ", [fldDiscountResonID] = @fldDiscountResonID" & _
                    ", [fldDiscountTypeID] = @fldDiscountTypeID" & _
                    ", [fldSaleDiscount] = @fldSaleDiscount" & _
                    ", [fldSaleInvoiceNumber] = @fldSaleInvoiceNumber" & _
                    ", [fldSaleMarkDown] = @fldSaleMarkDown" & _
                    ", [fldSaleComputerName] = @fldSaleComputerName" & _
                    ", [fldSalesShiftID] = @fldSalesShiftID" & _
                    ", [fldSaleGrandTotalEx] = @fldSaleGrandTotalEx" & _
                    ", [fldSaleHoldComment] = @fldSaleHoldComment" & _
                    ", [fldSaledHold] = @fldSaledHold" & _
                    ", [fldSalePostcode] = @fldSalePostcode" & _
                    ", [fldSaleComplete] = @fldSaleComplete" & _
                    ", [fldSaleInTender] = @fldSaleInTender" & _
                    ", [fldSaleTaxTotal] = @fldSaleTaxTotal" & _
                    ", [fldSaleExported] = @fldSaleExported" & _
                    ", [SaleNotes] = @SaleNotes" & _
                    ", [SaleInTenderTimestampUtc] = @SaleInTenderTimestampUtc" & _
                    ", [TableID] = @TableID" & _
                    ", [LoyaltyCardID] = @LoyaltyCardID" & _
                    ", [LastExportError] = @LastExportError" & _
                    ", [SmsOrderID] = @SmsOrderID" & _
                    " WHERE [fldSaleID] = @fldSaleID"

                ' The connection lives only for this call, and the Using block disposes it even
                ' when ExecuteNonQuery throws.
                Using scExisting As New SqlConnection(g_strConnectionString)
                    scExisting.Open()
                    Using cmd As New SqlCommand(strSQL, scExisting)
                        ' 60 seconds replaces SqlCommand's default of 30, which gives the update
                        ' longer before a timeout SqlException is raised.
                        cmd.CommandTimeout = 60
                        ' SqlClient binds parameters by name, so adding @fldSaleID first, although
                        ' it appears last in the statement, does not matter.
                        cmd.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = drRow(FieldNamefldSaleID)
                        ' Each value is assigned straight from the row with no conversion.
                        ' SqlClient treats a parameter whose Value is Nothing as not supplied, and
                        ' the server then rejects the statement. Empty columns therefore have to
                        ' come back from the row as DBNull.Value.
                        cmd.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = drRow(FieldNamefldSaleDateTime)
                        cmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                        cmd.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerID)
                        ' Money holds four decimal places, so finer fractions in the value are not
                        ' kept in the column.
                        cmd.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = drRow(FieldNamefldSaleMoneyReceived)
                        cmd.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountResonID)
                        cmd.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountTypeID)
                        cmd.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = drRow(FieldNamefldSaleDiscount)
                        ' VarChar parameters are sent as non-Unicode text, unlike @LastExportError
                        ' below, which is NVarChar.
                        cmd.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleInvoiceNumber)
                        cmd.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = drRow(FieldNamefldSaleMarkDown)
                        cmd.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleComputerName)
                        cmd.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
                        cmd.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = drRow(FieldNamefldSaleGrandTotalEx)
                        cmd.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleHoldComment)
                        cmd.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = drRow(FieldNamefldSaledHold)
                        cmd.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = drRow(FieldNamefldSalePostcode)
                        cmd.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = drRow(FieldNamefldSaleComplete)
                        cmd.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleInTender)
                        cmd.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = drRow(FieldNamefldSaleTaxTotal)
                        cmd.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = drRow(FieldNamefldSaleExported)
                        cmd.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = drRow(FieldNameSaleNotes)
                        ' This timestamp is DateTime2, while fldSaleDateTime above is DateTime,
                        ' which has a narrower range and coarser precision. A DateTime.MinValue
                        ' would be accepted here but is out of range for the older type.
                        cmd.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = drRow(FieldNameSaleInTenderTimestampUtc)
                        cmd.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameTableID)
                        cmd.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameLoyaltyCardID)
                        cmd.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = drRow(FieldNameLastExportError)
                        cmd.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = drRow(FieldNameSmsOrderID)
                        ' The affected-row count is discarded, so an fldSaleID that matches no row
                        ' completes without any error.
                        cmd.ExecuteNonQuery()
                    End Using
                    ' Closing here and disposing at End Using both release the connection. Closing
                    ' a connection that is already closed has no further effect.
                    scExisting.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                ' Throw without an argument keeps the abort's own type and stack trace, and it
                ' keeps the general Catch below from turning it into an ApplicationException. The
                ' runtime raises a thread abort again at the end of a Catch in any case.
                objPT.Exception(exThread)
                Throw
            Catch ex As Exception
                objPT.Exception(ex)
                ' Any other failure, such as a timeout, a conversion error or a constraint error
                ' from the server, becomes an ApplicationException. Its message starts with the
                ' method name and ends with the original message, and the original exception is
                ' kept as InnerException.
                Throw New ApplicationException("clsDbSales.Update: Error updating record in table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '''<summary>Updates a record in the "Sales" table.</summary>
    Friend Shared Sub Update( _
        ByVal lngfldSaleID As Long, _
        ByVal ParamArray aspParams() As SqlParameter)
        Using objPT As New TraceObject
            Dim strSQL As String
            ' Holds one "[column] = @column" fragment for each parameter the caller passes, in the
            ' order given.
            Dim astrSetClauses As New List(Of String)
            Try

                ' Each parameter's name also serves as the column name, so the caller decides
                ' which columns are written and which keep their stored values.
                For Each pParam As SqlParameter In aspParams
                    ' This check runs before any connection is opened. Its ApplicationException is
                    ' caught by the general Catch below and wrapped again, giving a message such
                    ' as "clsDbSales.Update: Error updating record in table "Sales": Parameter
                    ' name missing leading '@'. Parameter: SaleNotes".
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If
                    ' TrimStart strips leading '@' characters only, so "@SaleNotes" yields the
                    ' fragment "[SaleNotes] = @SaleNotes".
                    astrSetClauses.Add("[" & pParam.ParameterName.TrimStart("@"c) & "] = " & pParam.ParameterName)
                Next
                ' For parameters @fldSaleComplete and @SaleNotes, the statement becomes "UPDATE
                ' [Sales] SET [fldSaleComplete] = @fldSaleComplete, [SaleNotes] = @SaleNotes WHERE
                ' [fldSaleID] = @fldSaleID", and the other columns are left untouched. With no
                ' parameters the SET list is empty, so the server rejects the statement and the
                ' error comes back wrapped.
                strSQL = "UPDATE [Sales] SET " & _
                         String.Join(", ", astrSetClauses.ToArray) & _
                    " WHERE [fldSaleID] = @fldSaleID"

                ' This overload owns its connection just as the first one does, opening it per
                ' call and disposing it at End Using.
                Using scExisting As New SqlConnection(g_strConnectionString)
                    scExisting.Open()
                    Using cmd As New SqlCommand(strSQL, scExisting)
                        cmd.CommandTimeout = 60
                        ' The key comes from lngfldSaleID rather than from the caller's list,
                        ' which supplies only the SET values.
                        cmd.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID
                        ' The caller's own SqlParameter objects are added, with the types, sizes
                        ' and values the caller gave them. SqlClient rejects a parameter that
                        ' another command's collection already holds, so pass new objects on each
                        ' call.
                        cmd.Parameters.AddRange(aspParams)
                        ' As with the other overloads, a missing fldSaleID affects zero rows and
                        ' raises nothing.
                        cmd.ExecuteNonQuery()
                    End Using
                    scExisting.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                ' A thread abort is handled as in the first overload: it is handed to the trace
                ' object and rethrown unchanged.
                objPT.Exception(exThread)
                Throw
            Catch ex As Exception
                objPT.Exception(ex)
                ' The wrap covers the name check in the loop as well, so callers see a single
                ' ApplicationException type for bad parameter names and for database failures.
                Throw New ApplicationException("clsDbSales.Update: Error updating record in table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '''<summary>Updates a record in the "Sales" table.</summary>
    Friend Shared Sub Update( _
        ByVal scConnection As SqlConnection, _
        ByVal lngfldSaleID As Long, _
        ByVal dtfldSaleDateTime As DateTime, _
        ByVal shtfldOperatorCode As Short?, _
        ByVal lngfldCustomerID As Long, _
        ByVal decfldSaleMoneyReceived As Decimal, _
        ByVal lngfldDiscountResonID As Long?, _
        ByVal lngfldDiscountTypeID As Long?, _
        ByVal decfldSaleDiscount As Decimal?, _
        ByVal strfldSaleInvoiceNumber As String, _
        ByVal decfldSaleMarkDown As Decimal?, _
        ByVal strfldSaleComputerName As String, _
        ByVal lngfldSalesShiftID As Long?, _
        ByVal decfldSaleGrandTotalEx As Decimal?, _
        ByVal strfldSaleHoldComment As String, _
        ByVal blnfldSaledHold As Boolean?, _
        ByVal strfldSalePostcode As String, _
        ByVal blnfldSaleComplete As Boolean?, _
        ByVal strfldSaleInTender As String, _
        ByVal decfldSaleTaxTotal As Decimal?, _
        ByVal blnfldSaleExported As Boolean?, _
        ByVal strSaleNotes As String, _
        ByVal dtSaleInTenderTimestampUtc As Date?, _
        ByVal guidTableID As Guid?, _
        ByVal guidLoyaltyCardID As Guid?, _
        ByVal strLastExportError As String, _
        ByVal intSmsOrderID As Integer?)
        ' This overload never opens, closes or disposes scConnection. The caller owns it and must
        ' pass it open, because ExecuteNonQuery on a closed connection throws
        ' InvalidOperationException, which would then be wrapped below.
        Using objPT As New TraceObject
            Try
                ' The same 25-column SET list is used as in the row-based overloads, so every
                ' column is overwritten from the arguments.
                Dim strSQL As String = "UPDATE [Sales] SET " & _
                    "[fldSaleDateTime] = @fldSaleDateTime" & _
                    ", [fldOperatorCode] = @fldOperatorCode" & _
                    ", [fldCustomerID] = @fldCustomerID" & _
                    ", [fldSaleMoneyReceived] = @fldSaleMoneyReceived" & _
                    ", [fldDiscountResonID] = @fldDiscountResonID" & _
                    ", [fldDiscountTypeID] = @fldDiscountTypeID" & _
                    ", [fldSaleDiscount] = @fldSaleDiscount" & _
                    ", [fldSaleInvoiceNumber] = @fldSaleInvoiceNumber" & _
                    ", [fldSaleMarkDown] = @fldSaleMarkDown" & _
                    ", [fldSaleComputerName] = @fldSaleComputerName" & _
                    ", [fldSalesShiftID] = @fldSalesShiftID" & _
                    ", [fldSaleGrandTotalEx] = @fldSaleGrandTotalEx" & _
                    ", [fldSaleHoldComment] = @fldSaleHoldComment" & _
                    ", [fldSaledHold] = @fldSaledHold" & _
                    ", [fldSalePostcode] = @fldSalePostcode" & _
                    ", [fldSaleComplete] = @fldSaleComplete" & _
                    ", [fldSaleInTender] = @fldSaleInTender" & _
                    ", [fldSaleTaxTotal] = @fldSaleTaxTotal" & _
                    ", [fldSaleExported] = @fldSaleExported" & _
                    ", [SaleNotes] = @SaleNotes" & _
                    ", [SaleInTenderTimestampUtc] = @SaleInTenderTimestampUtc" & _
                    ", [TableID] = @TableID" & _
                    ", [LoyaltyCardID] = @LoyaltyCardID" & _
                    ", [LastExportError] = @LastExportError" & _
                    ", [SmsOrderID] = @SmsOrderID" & _
                    " WHERE [fldSaleID] = @fldSaleID"

                ' Only the command is disposed here, and scConnection stays open for the caller's
                ' later work.
                Using cmd As New SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60
                    ' The key, the sale time, the customer ID and the money received are
                    ' non-nullable arguments. They are always sent as values, so this overload
                    ' cannot write NULL to those four columns.
                    cmd.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID
                    cmd.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = dtfldSaleDateTime
                    ' A Nullable with no value is mapped to DBNull.Value, which SqlClient sends as
                    ' SQL NULL. Leaving Value as Nothing would instead count as an unsupplied
                    ' parameter and fail the statement.
                    If shtfldOperatorCode Is Nothing OrElse Not shtfldOperatorCode.HasValue Then
                        cmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = System.DBNull.Value
                    Else
                        ' A Nullable that holds a value is boxed as its underlying Short, so an
                        ' operator code of 7 is sent as SmallInt 7.
                        cmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    End If
                    cmd.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
                    cmd.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = decfldSaleMoneyReceived
                    If lngfldDiscountResonID Is Nothing OrElse Not lngfldDiscountResonID.HasValue Then
                        cmd.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = System.DBNull.Value
                    Else
                        cmd.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
                    End If
                    If lngfldDiscountTypeID Is Nothing OrElse Not lngfldDiscountTypeID.HasValue Then
                        cmd.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = System.DBNull.Value
                    Else
                        cmd.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
                    End If
                    If decfldSaleDiscount Is Nothing OrElse Not decfldSaleDiscount.HasValue Then
                        cmd.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = System.DBNull.Value
                    Else
                        cmd.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = decfldSaleDiscount
                    End If
                    ' Strings are mapped to NULL only when they are Nothing. An empty string is
                    ' sent as an empty value, not as NULL.
                    If strfldSaleInvoiceNumber Is Nothing Then
                        cmd.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        cmd.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = strfldSaleInvoiceNumber
                    End If
                    If decfldSaleMarkDown Is Nothing OrElse Not decfldSaleMarkDown.HasValue Then
                        cmd.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = System.DBNull.Value
                    Else
                        cmd.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = decfldSaleMarkDown
                    End If
                    If strfldSaleComputerName Is Nothing Then
                        cmd.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        cmd.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = strfldSaleComputerName
                    End If
                    ' The same Nullable-to-DBNull pattern applies to every Long?, Decimal?,
                    ' Boolean?, Date?, Guid? and Integer? argument that follows.
                    If lngfldSalesShiftID Is Nothing OrElse Not lngfldSalesShiftID.HasValue Then
                        cmd.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = System.DBNull.Value
                    Else
                        cmd.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                    End If
                    If decfldSaleGrandTotalEx Is Nothing OrElse Not decfldSaleGrandTotalEx.HasValue Then
                        cmd.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = System.DBNull.Value
                    Else
                        cmd.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = decfldSaleGrandTotalEx
                    End If
                    If strfldSaleHoldComment Is Nothing Then
                        cmd.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        cmd.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = strfldSaleHoldComment
                    End If
                    ' For Bit parameters, True and False are sent as 1 and 0 and a missing value
                    ' as NULL, so callers can write any of the three.
                    If blnfldSaledHold Is Nothing OrElse Not blnfldSaledHold.HasValue Then
                        cmd.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = System.DBNull.Value
                    Else
                        cmd.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = blnfldSaledHold
                    End If
                    If strfldSalePostcode Is Nothing Then
                        cmd.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        cmd.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = strfldSalePostcode
                    End If
                    If blnfldSaleComplete Is Nothing OrElse Not blnfldSaleComplete.HasValue Then
                        cmd.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = System.DBNull.Value
                    Else
                        cmd.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = blnfldSaleComplete
                    End If
                    ' fldSaleInTender is a string here rather than a flag, sent as VarChar, and
                    ' Nothing becomes NULL as for the other strings.
                    If strfldSaleInTender Is Nothing Then
                        cmd.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        cmd.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = strfldSaleInTender
                    End If
                    If decfldSaleTaxTotal Is Nothing OrElse Not decfldSaleTaxTotal.HasValue Then
                        cmd.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = System.DBNull.Value
                    Else
                        cmd.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = decfldSaleTaxTotal
                    End If
                    If blnfldSaleExported Is Nothing OrElse Not blnfldSaleExported.HasValue Then
                        cmd.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = System.DBNull.Value
                    Else
                        cmd.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = blnfldSaleExported
                    End If
                    If strSaleNotes Is Nothing Then
                        cmd.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        cmd.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = strSaleNotes
                    End If
                    ' Date? goes to DateTime2, so its full range and precision pass through,
                    ' unlike dtfldSaleDateTime, which is sent as DateTime.
                    If dtSaleInTenderTimestampUtc Is Nothing OrElse Not dtSaleInTenderTimestampUtc.HasValue Then
                        cmd.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = System.DBNull.Value
                    Else
                        cmd.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = dtSaleInTenderTimestampUtc
                    End If
                    ' A Guid argument is written as given, and only a Guid? with no value becomes
                    ' NULL.
                    If guidTableID Is Nothing OrElse Not guidTableID.HasValue Then
                        cmd.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = System.DBNull.Value
                    Else
                        cmd.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = guidTableID
                    End If
                    If guidLoyaltyCardID Is Nothing OrElse Not guidLoyaltyCardID.HasValue Then
                        cmd.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = System.DBNull.Value
                    Else
                        cmd.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = guidLoyaltyCardID
                    End If
                    ' NVarChar keeps Unicode characters in the export error text, while the other
                    ' string columns are sent as VarChar.
                    If strLastExportError Is Nothing Then
                        cmd.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        cmd.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = strLastExportError
                    End If
                    ' The Integer? type already keeps the value within the SQL int range, so this
                    ' parameter cannot overflow.
                    If intSmsOrderID Is Nothing OrElse Not intSmsOrderID.HasValue Then
                        cmd.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = System.DBNull.Value
                    Else
                        cmd.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = intSmsOrderID
                    End If
                    ' Runs on the caller's connection. As elsewhere, zero affected rows is not
                    ' reported.
                    cmd.ExecuteNonQuery()
                End Using
            Catch exThread As Threading.ThreadAbortException
                ' A thread abort is handled as in the other overloads: it is logged through the
                ' trace object and rethrown unchanged.
                objPT.Exception(exThread)
                Throw
            Catch ex As Exception
                objPT.Exception(ex)
                ' Failures are wrapped the same way here, so an InvalidOperationException from a
                ' closed scConnection reaches the caller as this ApplicationException.
                Throw New ApplicationException("clsDbSales.Update: Error updating record in table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '''<summary>Updates a record in the "Sales" table.</summary>
    Friend Shared Sub Update( _
        ByVal scConnection As SqlConnection, _
        ByVal drRow As clsDbSales.clsDrSales)
        ' This overload reads values from the row like the first overload but uses the caller's
        ' connection like the typed overload. scConnection must already be open and is left open
        ' afterwards.
        Using objPT As New TraceObject
            Try
                Dim strSQL As String = "UPDATE [Sales] SET " & _
                    "[fldSaleDateTime] = @fldSaleDateTime" & _
                    ", [fldOperatorCode] = @fldOperatorCode" & _
                    ", [fldCustomerID] = @fldCustomerID" & _
                    ", [fldSaleMoneyReceived] = @fldSaleMoneyReceived" & _
                    ", [fldDiscountResonID] = @fldDiscountResonID" & _
                    ", [fldDiscountTypeID] = @fldDiscountTypeID" & _
                    ", [fldSaleDiscount] = @fldSaleDiscount" & _
                    ", [fldSaleInvoiceNumber] = @fldSaleInvoiceNumber" & _
                    ", [fldSaleMarkDown] = @fldSaleMarkDown" & _
                    ", [fldSaleComputerName] = @fldSaleComputerName" & _
                    ", [fldSalesShiftID] = @fldSalesShiftID" & _
                    ", [fldSaleGrandTotalEx] = @fldSaleGrandTotalEx" & _
                    ", [fldSaleHoldComment] = @fldSaleHoldComment" & _
                    ", [fldSaledHold] = @fldSaledHold" & _
                    ", [fldSalePostcode] = @fldSalePostcode" & _
                    ", [fldSaleComplete] = @fldSaleComplete" & _
                    ", [fldSaleInTender] = @fldSaleInTender" & _
                    ", [fldSaleTaxTotal] = @fldSaleTaxTotal" & _
                    ", [fldSaleExported] = @fldSaleExported" & _
                    ", [SaleNotes] = @SaleNotes" & _
                    ", [SaleInTenderTimestampUtc] = @SaleInTenderTimestampUtc" & _
                    ", [TableID] = @TableID" & _
                    ", [LoyaltyCardID] = @LoyaltyCardID" & _
                    ", [LastExportError] = @LastExportError" & _
                    ", [SmsOrderID] = @SmsOrderID" & _
                    " WHERE [fldSaleID] = @fldSaleID"

                ' Only the command is created and disposed here, and the caller keeps control of
                ' scConnection.
                Using cmd As New SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60
                    ' The clsDbSales qualifier points to the same field-name members the first
                    ' overload uses unqualified, so both row overloads read the same columns.
                    cmd.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = drRow(clsDbSales.FieldNamefldSaleID)
                    cmd.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = drRow(clsDbSales.FieldNamefldSaleDateTime)
                    ' Values are assigned straight from the row, so empty columns must arrive as
                    ' DBNull.Value and not as Nothing, or SqlClient treats the parameter as
                    ' missing.
                    cmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(clsDbSales.FieldNamefldOperatorCode)
                    cmd.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = drRow(clsDbSales.FieldNamefldCustomerID)
                    cmd.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = drRow(clsDbSales.FieldNamefldSaleMoneyReceived)
                    cmd.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow(clsDbSales.FieldNamefldDiscountResonID)
                    cmd.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = drRow(clsDbSales.FieldNamefldDiscountTypeID)
                    cmd.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = drRow(clsDbSales.FieldNamefldSaleDiscount)
                    cmd.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = drRow(clsDbSales.FieldNamefldSaleInvoiceNumber)
                    cmd.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = drRow(clsDbSales.FieldNamefldSaleMarkDown)
                    cmd.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = drRow(clsDbSales.FieldNamefldSaleComputerName)
                    cmd.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(clsDbSales.FieldNamefldSalesShiftID)
                    cmd.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = drRow(clsDbSales.FieldNamefldSaleGrandTotalEx)
                    cmd.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = drRow(clsDbSales.FieldNamefldSaleHoldComment)
                    cmd.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = drRow(clsDbSales.FieldNamefldSaledHold)
                    cmd.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = drRow(clsDbSales.FieldNamefldSalePostcode)
                    cmd.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = drRow(clsDbSales.FieldNamefldSaleComplete)
                    cmd.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = drRow(clsDbSales.FieldNamefldSaleInTender)
                    cmd.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = drRow(clsDbSales.FieldNamefldSaleTaxTotal)
                    cmd.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = drRow(clsDbSales.FieldNamefldSaleExported)
                    cmd.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = drRow(clsDbSales.FieldNameSaleNotes)
                    ' DateTime2 is used here for the timestamp while @fldSaleDateTime above is
                    ' DateTime, matching the first overload.
                    cmd.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = drRow(clsDbSales.FieldNameSaleInTenderTimestampUtc)
                    cmd.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = drRow(clsDbSales.FieldNameTableID)
                    cmd.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = drRow(clsDbSales.FieldNameLoyaltyCardID)
                    cmd.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = drRow(clsDbSales.FieldNameLastExportError)
                    cmd.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = drRow(clsDbSales.FieldNameSmsOrderID)
                    ' The row count is ignored, so an update whose fldSaleID matches nothing
                    ' returns normally.
                    cmd.ExecuteNonQuery()
                End Using
            Catch exThread As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown with its original type, the same as in the
                ' other three overloads.
                objPT.Exception(exThread)
                Throw
            Catch ex As Exception
                objPT.Exception(ex)
                ' Every other exception is wrapped with the same message prefix and kept as
                ' InnerException, so callers of any overload handle one ApplicationException type.
                Throw New ApplicationException("clsDbSales.Update: Error updating record in table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
