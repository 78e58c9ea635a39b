' Reads and writes rows of the Sales table through SqlClient commands, as shared members of
' clsDbSales. The Update overloads change one row chosen by fldSaleID. They run either on a bare
' connection or inside a caller's transaction, and take the new values as a fixed argument list,
' as a typed clsDrSales row, or as SqlParameters whose names double as column names. The caller
' owns the connection, opens it, and commits or rolls back the transaction. The GetDataRow
' functions open their own connection from g_strConnectionString and return the first row read, or
' Nothing. Every member runs inside a TraceObject, hands any exception to TraceObject.Exception,
' and rethrows failures other than thread aborts as an ApplicationException that keeps the
' original as InnerException.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSales


    '''<summary>Update DB row in provided database connection.
    ''' Use values in provided Sql Parameters.</summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection,
                             ByVal lngfldSaleID As Long,
                             ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        ' The TraceObject lives for the whole call, so its disposal runs whether the update
        ' returns normally or throws.
        Using _
            TraceObject As New TraceObject
            Dim strSql As String
            ' Collects one "[column] = @name" assignment per caller parameter, in the order the
            ' parameters were passed.
            Dim asFieldList As New List(Of String)

            Try
                ' Each parameter name, minus its leading '@', becomes the column name, so callers
                ' must name parameters exactly after Sales columns; for example "@fldSaleDiscount"
                ' yields "[fldSaleDiscount] = @fldSaleDiscount".
                For Each spItem As SqlClient.SqlParameter In aspParams
                    ' A name without '@' is rejected before any SQL is built; because the check
                    ' throws inside the Try, the caller receives it wrapped by the general Catch
                    ' below rather than as thrown here.
                    If Not spItem.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spItem.ParameterName)
                    asFieldList.Add("[" & spItem.ParameterName.TrimStart("@"c) & "] = " & spItem.ParameterName)
                Next

                ' With parameters @fldSaleComplete and @fldSaleExported the text becomes UPDATE
                ' [Sales] SET [fldSaleComplete] = @fldSaleComplete, [fldSaleExported] =
                ' @fldSaleExported WHERE [fldSaleID] = @fldSaleID, and all other columns keep
                ' their values. With no parameters the SET list is empty, the server rejects the
                ' statement on execution, and the error reaches the caller as the wrapped
                ' ApplicationException.
                strSql = "UPDATE [Sales] SET " & String.Join(", ", asFieldList.ToArray()) & " WHERE [fldSaleID] = @fldSaleID"

                ' The command carries no transaction, so scConnection must already be open and
                ' must have no pending SqlTransaction; SqlClient refuses to run a command on a
                ' connection with an open transaction unless the command is enlisted in it.
                Using cmdUpdate As New SqlClient.SqlCommand(strSql, scConnection)
                    cmdUpdate.CommandTimeout = 60
                    ' The key is added separately from the caller's parameters, so the row is
                    ' chosen only by lngfldSaleID, and the caller's parameters only supply SET
                    ' values.
                    cmdUpdate.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID
                    ' The caller's own SqlParameter objects are attached here. SqlClient lets a
                    ' parameter belong to only one command's collection at a time, so callers
                    ' should build fresh instances for each call.
                    cmdUpdate.Parameters.AddRange(aspParams)
                    ' The affected-row count is not read, so an ID that matches no row completes
                    ' without any error.
                    cmdUpdate.ExecuteNonQuery()
                End Using
            Catch oEx As System.Threading.ThreadAbortException
                ' A thread abort is logged and rethrown unchanged by the bare Throw, so it is kept
                ' apart from the ApplicationException wrapping below.
                TraceObject.Exception(oEx)
                Throw
            Catch ex As System.Exception
                TraceObject.Exception(ex)
                ' Every other failure, including the missing-'@' check, is rethrown with the
                ' method and table name prefixed to the original message; the original exception
                ' is kept as InnerException for its stack trace.
                Throw New System.ApplicationException("clsDbSales.Update: Error updating record in table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    '''<summary>Update DB row in provided database connection & transaction.
    '''Update values in the Sales row specified by lngfldSaleID.</summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection,
                             ByVal stTransaction As SqlClient.SqlTransaction,
                             ByVal lngfldSaleID As Long,
                             ByVal dtfldSaleDateTime As Date,
                             ByVal shtfldOperatorCode As Short?,
                             ByVal lngfldCustomerID As Long,
                             ByVal decfldSaleMoneyReceived As Decimal,
                             ByVal lngfldDiscountResonID As Long?,
                             ByVal lngfldDiscountTypeID As Long?,
                             ByVal decfldSaleDiscount As Decimal?,
                             ByVal strfldSaleInvoiceNumber As String,
                             ByVal decfldSaleMarkDown As Decimal?,
                             ByVal strfldSaleComputerName As String,
                             ByVal lngfldSalesShiftID As Long?,
                             ByVal decfldSaleGrandTotalEx As Decimal?,
                             ByVal strfldSaleHoldComment As String,
                             ByVal blnfldSaledHold As Boolean?,
                             ByVal strfldSalePostcode As String,
                             ByVal blnfldSaleComplete As Boolean?,
                             ByVal strfldSaleInTender As String,
                             ByVal decfldSaleTaxTotal As Decimal?,
                             ByVal blnfldSaleExported As Boolean?,
                             ByVal strSaleNotes As String,
                             ByVal dtSaleInTenderTimestampUtc As DateTime?,
                             ByVal guidTableID As Guid?,
                             ByVal guidLoyaltyCardID As Guid?,
                             ByVal strLastExportError As String,
                             ByVal intSmsOrderID As Integer?)
        Using _
            TraceObject As New TraceObject
            Try
                ' The column list is fixed, so all 25 non-key columns are overwritten on every
                ' call: a caller that wants to keep a value must pass the current one back, and
                ' passing Nothing for a nullable argument stores NULL.
                Dim strSql As String = "UPDATE [Sales] SET [fldSaleDateTime] = @fldSaleDateTime, [fldOperatorCode] = @fldOperatorCode, [fldCustomerID] = @fldCustomerID, [fldSaleMoneyReceived] = @fldSaleMoneyReceived, [fldDiscountResonID] = @fldDiscountResonID, [fldDiscountTypeID] = @fldDiscountTypeID, [fldSaleDiscount] = @fldSaleDiscount, [fldSaleInvoiceNumber] = @fldSaleInvoiceNumber, [fldSaleMarkDown] = @fldSaleMarkDown, [fldSaleComputerName] = @fldSaleComputerName, [fldSalesShiftID] = @fldSalesShiftID, [fldSaleGrandTotalEx] = @fldSaleGrandTotalEx, [fldSaleHoldComment] = @fldSaleHoldComment, [fldSaledHold] = @fldSaledHold, [fldSalePostcode] = @fldSalePostcode, [fldSaleComplete] = @fldSaleComplete, [fldSaleInTender] = @fldSaleInTender, [fldSaleTaxTotal] = @fldSaleTaxTotal, [fldSaleExported] = @fldSaleExported, [SaleNotes] = @SaleNotes, [SaleInTenderTimestampUtc] = @SaleInTenderTimestampUtc, [TableID] = @TableID, [LoyaltyCardID] = @LoyaltyCardID, [LastExportError] = @LastExportError, [SmsOrderID] = @SmsOrderID WHERE [fldSaleID] = @fldSaleID"
                ' Enlisting the command in stTransaction makes the write part of the caller's unit
                ' of work, so it lasts only if the caller commits. SqlClient requires
                ' stTransaction to belong to scConnection.
                Using cmdUpdate As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    cmdUpdate.CommandTimeout = 60
                    ' The key goes first but is matched by name, so its place in the collection
                    ' does not matter to the statement.
                    cmdUpdate.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID
                    ' dtfldSaleDateTime is a non-nullable Date and is always sent.
                    ' SqlDbType.DateTime accepts only dates from 1753 onward, so an unset Date,
                    ' whose default is year 1, fails when the command executes.
                    cmdUpdate.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = dtfldSaleDateTime
                    ' Every nullable argument uses this test: Nothing becomes DBNull.Value and
                    ' writes SQL NULL, otherwise the value is sent, so shtfldOperatorCode =
                    ' Nothing stores NULL and 7 stores 7. The branch is needed because a parameter
                    ' whose Value is Nothing counts as not supplied in SqlClient, and the
                    ' statement would fail instead of writing NULL.
                    If shtfldOperatorCode Is Nothing Then
                        cmdUpdate.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = DBNull.Value
                    Else
                        cmdUpdate.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    End If
                    ' fldCustomerID and fldSaleMoneyReceived come from non-nullable arguments, so
                    ' this overload can never set those two columns to NULL.
                    cmdUpdate.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
                    ' The SQL money type holds four decimal places, so the stored amount has at
                    ' most four digits after the point.
                    cmdUpdate.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = decfldSaleMoneyReceived
                    If lngfldDiscountResonID Is Nothing Then
                        cmdUpdate.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdUpdate.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
                    End If
                    If lngfldDiscountTypeID Is Nothing Then
                        cmdUpdate.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdUpdate.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
                    End If
                    If decfldSaleDiscount Is Nothing Then
                        cmdUpdate.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdUpdate.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = decfldSaleDiscount
                    End If
                    ' String arguments use the same Nothing test. VarChar sends the text as
                    ' non-Unicode, unlike LastExportError further down, which is sent as NVarChar.
                    If strfldSaleInvoiceNumber Is Nothing Then
                        cmdUpdate.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdUpdate.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = strfldSaleInvoiceNumber
                    End If
                    If decfldSaleMarkDown Is Nothing Then
                        cmdUpdate.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdUpdate.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = decfldSaleMarkDown
                    End If
                    If strfldSaleComputerName Is Nothing Then
                        cmdUpdate.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdUpdate.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = strfldSaleComputerName
                    End If
                    If lngfldSalesShiftID Is Nothing Then
                        cmdUpdate.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdUpdate.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                    End If
                    If decfldSaleGrandTotalEx Is Nothing Then
                        cmdUpdate.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdUpdate.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = decfldSaleGrandTotalEx
                    End If
                    If strfldSaleHoldComment Is Nothing Then
                        cmdUpdate.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdUpdate.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = strfldSaleHoldComment
                    End If
                    ' Boolean? values go out as Bit, so True stores 1, False stores 0 and Nothing
                    ' stores NULL.
                    If blnfldSaledHold Is Nothing Then
                        cmdUpdate.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdUpdate.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = blnfldSaledHold
                    End If
                    If strfldSalePostcode Is Nothing Then
                        cmdUpdate.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdUpdate.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = strfldSalePostcode
                    End If
                    If blnfldSaleComplete Is Nothing Then
                        cmdUpdate.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdUpdate.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = blnfldSaleComplete
                    End If
                    If strfldSaleInTender Is Nothing Then
                        cmdUpdate.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdUpdate.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = strfldSaleInTender
                    End If
                    If decfldSaleTaxTotal Is Nothing Then
                        cmdUpdate.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdUpdate.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = decfldSaleTaxTotal
                    End If
                    If blnfldSaleExported Is Nothing Then
                        cmdUpdate.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdUpdate.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = blnfldSaleExported
                    End If
                    If strSaleNotes Is Nothing Then
                        cmdUpdate.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdUpdate.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = strSaleNotes
                    End If
                    ' The UTC timestamp uses DateTime2, which has a wider range and finer
                    ' precision than the DateTime type used for fldSaleDateTime.
                    If dtSaleInTenderTimestampUtc Is Nothing Then
                        cmdUpdate.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = DBNull.Value
                    Else
                        cmdUpdate.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = dtSaleInTenderTimestampUtc
                    End If
                    ' Guid? arguments map to UniqueIdentifier; Nothing clears the reference to
                    ' NULL.
                    If guidTableID Is Nothing Then
                        cmdUpdate.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        cmdUpdate.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = guidTableID
                    End If
                    If guidLoyaltyCardID Is Nothing Then
                        cmdUpdate.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        cmdUpdate.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = guidLoyaltyCardID
                    End If
                    If strLastExportError Is Nothing Then
                        cmdUpdate.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdUpdate.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = strLastExportError
                    End If
                    If intSmsOrderID Is Nothing Then
                        cmdUpdate.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdUpdate.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = intSmsOrderID
                    End If
                    ' As in the ParamArray overloads, the row count is ignored, so an unknown
                    ' lngfldSaleID updates nothing and raises nothing.
                    cmdUpdate.ExecuteNonQuery()
                End Using
            Catch oEx As System.Threading.ThreadAbortException
                TraceObject.Exception(oEx)
                Throw
            Catch ex As System.Exception
                TraceObject.Exception(ex)
                ' Error handling matches the other Update overloads, so callers see one exception
                ' type whichever overload they use.
                Throw New System.ApplicationException("clsDbSales.Update: Error updating record in table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    '''<summary>Update DB row in provided database connection & transaction.
    '''Update values in the Sales row specified by the DataRow.</summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection,
                             ByVal stTransaction As SqlClient.SqlTransaction,
                             ByVal drRow As clsDbSales.clsDrSales)
        Using _
            TraceObject As New TraceObject
            Try
                ' The statement text is identical to the argument-list overload, so both write the
                ' same 25 columns; the two differ only in where the values come from.
                Dim strSql As String = "UPDATE [Sales] SET [fldSaleDateTime] = @fldSaleDateTime, [fldOperatorCode] = @fldOperatorCode, [fldCustomerID] = @fldCustomerID, [fldSaleMoneyReceived] = @fldSaleMoneyReceived, [fldDiscountResonID] = @fldDiscountResonID, [fldDiscountTypeID] = @fldDiscountTypeID, [fldSaleDiscount] = @fldSaleDiscount, [fldSaleInvoiceNumber] = @fldSaleInvoiceNumber, [fldSaleMarkDown] = @fldSaleMarkDown, [fldSaleComputerName] = @fldSaleComputerName, [fldSalesShiftID] = @fldSalesShiftID, [fldSaleGrandTotalEx] = @fldSaleGrandTotalEx, [fldSaleHoldComment] = @fldSaleHoldComment, [fldSaledHold] = @fldSaledHold, [fldSalePostcode] = @fldSalePostcode, [fldSaleComplete] = @fldSaleComplete, [fldSaleInTender] = @fldSaleInTender, [fldSaleTaxTotal] = @fldSaleTaxTotal, [fldSaleExported] = @fldSaleExported, [SaleNotes] = @SaleNotes, [SaleInTenderTimestampUtc] = @SaleInTenderTimestampUtc, [TableID] = @TableID, [LoyaltyCardID] = @LoyaltyCardID, [LastExportError] = @LastExportError, [SmsOrderID] = @SmsOrderID WHERE [fldSaleID] = @fldSaleID"
                Using cmdUpdate As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    cmdUpdate.CommandTimeout = 60
                    ' The key is read from the row's own fldSaleID column, so the database row
                    ' written is whichever one the in-memory value names at the time of the call.
                    cmdUpdate.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = drRow(FieldNamefldSaleID)
                    ' Values are passed straight from the row as Object. A null column already
                    ' reads as DBNull.Value through the DataRow indexer, so these lines need none
                    ' of the Nothing tests the argument-list overload uses.
                    cmdUpdate.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = drRow(FieldNamefldSaleDateTime)
                    cmdUpdate.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    cmdUpdate.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerID)
                    cmdUpdate.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = drRow(FieldNamefldSaleMoneyReceived)
                    cmdUpdate.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountResonID)
                    cmdUpdate.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountTypeID)
                    cmdUpdate.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = drRow(FieldNamefldSaleDiscount)
                    cmdUpdate.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleInvoiceNumber)
                    cmdUpdate.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = drRow(FieldNamefldSaleMarkDown)
                    cmdUpdate.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleComputerName)
                    cmdUpdate.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
                    cmdUpdate.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = drRow(FieldNamefldSaleGrandTotalEx)
                    cmdUpdate.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleHoldComment)
                    cmdUpdate.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = drRow(FieldNamefldSaledHold)
                    cmdUpdate.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = drRow(FieldNamefldSalePostcode)
                    cmdUpdate.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = drRow(FieldNamefldSaleComplete)
                    cmdUpdate.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleInTender)
                    cmdUpdate.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = drRow(FieldNamefldSaleTaxTotal)
                    cmdUpdate.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = drRow(FieldNamefldSaleExported)
                    cmdUpdate.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = drRow(FieldNameSaleNotes)
                    cmdUpdate.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = drRow(FieldNameSaleInTenderTimestampUtc)
                    cmdUpdate.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameTableID)
                    cmdUpdate.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameLoyaltyCardID)
                    cmdUpdate.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = drRow(FieldNameLastExportError)
                    ' The types declared here must stay in step with the argument-list overload,
                    ' which writes the same columns with the same SqlDbType values.
                    cmdUpdate.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = drRow(FieldNameSmsOrderID)
                    cmdUpdate.ExecuteNonQuery()
                End Using
            Catch oEx As System.Threading.ThreadAbortException
                TraceObject.Exception(oEx)
                Throw
            Catch ex As System.Exception
                TraceObject.Exception(ex)
                ' On any failure the caller's transaction is left as it was, and committing or
                ' rolling it back remains the caller's decision.
                Throw New System.ApplicationException("clsDbSales.Update: Error updating record in table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub



    '''<summary>Update DB row in provided database connection & transaction.
    ''' Use values in provided Sql Parameters.</summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection,
                             ByVal stTransaction As SqlClient.SqlTransaction,
                             ByVal lngfldSaleID As Long,
                             ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Using _
            TraceObject As New TraceObject
            Dim strSql As String
            Dim asFieldList As New List(Of String)

            Try
                For Each spItem As SqlClient.SqlParameter In aspParams
                    If Not spItem.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spItem.ParameterName)
                    asFieldList.Add("[" & spItem.ParameterName.TrimStart("@"c) & "] = " & spItem.ParameterName)
                Next

                ' A single parameter such as @LastExportError produces UPDATE [Sales] SET
                ' [LastExportError] = @LastExportError WHERE [fldSaleID] = @fldSaleID and leaves
                ' every other column untouched, unlike the fixed-column overloads.
                strSql = "UPDATE [Sales] SET " & String.Join(", ", asFieldList.ToArray()) & " WHERE [fldSaleID] = @fldSaleID"

                ' The only difference from the first ParamArray overload is that the command is
                ' enlisted in stTransaction, so this partial update commits or rolls back with the
                ' caller's other work.
                Using cmdUpdate As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    cmdUpdate.CommandTimeout = 60
                    cmdUpdate.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID
                    cmdUpdate.Parameters.AddRange(aspParams)
                    cmdUpdate.ExecuteNonQuery()
                End Using
            Catch oEx As System.Threading.ThreadAbortException
                TraceObject.Exception(oEx)
                Throw
            Catch ex As System.Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbSales.Update: Error updating record in table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '''<summary>Returns data row of the Sales table.
    '''The values in the row are determined by the first result of the Select statement.
    ''' Returns Nothing if there are no data rows in the table.</summary>
    Friend Shared Function GetDataRow() As clsDbSales.clsDrSales
        Using _
            TraceObject As New TraceObject
            ' Starts as Nothing and is returned unchanged when the query yields no rows.
            Dim drRow As clsDbSales.clsDrSales = Nothing
            Try
                ' The query has no WHERE or ORDER BY, so every Sales row is read into memory and
                ' the server decides which one comes first.
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"
                ' The function opens its own connection from g_strConnectionString, so it takes no
                ' part in any connection or transaction a caller is holding.
                Using conDb As New SqlClient.SqlConnection(g_strConnectionString)
                    conDb.Open()
                    Using cmdDb As New SqlClient.SqlCommand(strSql, conDb)
                        cmdDb.CommandTimeout = 60
                        Using daDataAdapter As New SqlClient.SqlDataAdapter(cmdDb)
                            Using tbTable As New clsDbSales.clsDtSales
                                ' Fill loads the whole result into the typed table before any row
                                ' is examined.
                                daDataAdapter.Fill(tbTable)
                                ' The DirectCast succeeds only if the typed table creates
                                ' clsDrSales rows. Only the row at index 0 is kept, and the other
                                ' rows are discarded.
                                If tbTable.Rows.Count > 0 Then drRow = DirectCast(tbTable.Rows(0), clsDbSales.clsDrSales)
                            End Using
                        End Using
                    End Using
                    ' The explicit Close runs only on success; on an exception, leaving the Using
                    ' block still closes the connection.
                    conDb.Close()
                End Using
            Catch oEx As System.Threading.ThreadAbortException
                TraceObject.Exception(oEx)
                Throw
            Catch ex As System.Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbSales.GetDataRow: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            ' This line is reached only when no exception escaped, so Nothing here always means
            ' the query returned zero rows.
            Return drRow
        End Using

    End Function

    '''<summary>Returns data row of the Sales table.
    '''The values in the row are determined by the parameters and by the Select statement.
    '''Parameters are combined using AND logic.
    '''Returns Nothing if there are no data rows in the table.</summary>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDbSales.clsDrSales
        Using _
            TraceObject As New TraceObject
            Dim drRow As clsDbSales.clsDrSales = Nothing
            Try
                Dim strSql As String
                ' Holds one equality condition per parameter; these conditions are joined with AND
                ' below.
                Dim asWhere As New List(Of String)

                strSql = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"

                For Each spItem As SqlClient.SqlParameter In aspParams
                    ' As in Update, a name without '@' throws inside the Try and reaches the
                    ' caller wrapped in the GetDataRow error message.
                    If Not spItem.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spItem.ParameterName)
                    ' Trim removes '@' from both ends of the name, while Update uses TrimStart;
                    ' "@fldCustomerID" yields "[fldCustomerID] = @fldCustomerID" either way.
                    asWhere.Add("[" & spItem.ParameterName.Trim("@"c) & "] = " & spItem.ParameterName)
                Next

                ' Two parameters give WHERE [fldCustomerID] = @fldCustomerID AND [fldSaleComplete]
                ' = @fldSaleComplete. With no parameters no WHERE is added, and the call behaves
                ' like the parameterless GetDataRow.
                If asWhere.Count > 0 Then strSql &= " WHERE " & Join(asWhere.ToArray(), " AND ")

                Using conDb As New SqlClient.SqlConnection(g_strConnectionString)
                    conDb.Open()
                    Using cmdDb As New SqlClient.SqlCommand(strSql, conDb)
                        cmdDb.CommandTimeout = 60
                        ' The caller's parameter objects are attached here to carry the filter
                        ' values. A parameter whose Value is DBNull.Value matches no rows, because
                        ' a comparison with NULL is never true under the default ANSI_NULLS
                        ' setting.
                        cmdDb.Parameters.AddRange(aspParams)
                        Using daDataAdapter As New SqlClient.SqlDataAdapter(cmdDb)
                            Using tbTable As New clsDbSales.clsDtSales
                                daDataAdapter.Fill(tbTable)
                                ' When several rows match, only the first is returned, and with no
                                ' ORDER BY their order is up to the server.
                                If tbTable.Rows.Count > 0 Then drRow = DirectCast(tbTable.Rows(0), clsDbSales.clsDrSales)
                            End Using
                        End Using
                    End Using
                    conDb.Close()
                End Using
            Catch oEx As System.Threading.ThreadAbortException
                TraceObject.Exception(oEx)
                Throw
            Catch ex As System.Exception
                TraceObject.Exception(ex)
                ' Failures are logged and rewrapped with this method's name, matching the error
                ' handling of the parameterless GetDataRow.
                Throw New System.ApplicationException("clsDbSales.GetDataRow: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            ' Nothing means no Sales row satisfied every condition; read errors always throw
            ' instead of returning Nothing.
            Return drRow
        End Using
    End Function

End Class
