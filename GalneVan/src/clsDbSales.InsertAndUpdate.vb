' Writes rows of the Sales table through parameterised SQL Server commands. One insert lets the
' database generate the sale key and reads it back into the row, another inserts a key the caller
' has already placed in the row, and the update overwrites every non-key column of an existing
' sale found by its key. Both inserts run on a connection and transaction that the caller opens,
' commits and disposes, so several inserts can succeed or fail together; the update opens its own
' connection from g_strConnectionString and commits on its own. Every routine logs failures
' through a TraceObject and rethrows them wrapped in an ApplicationException, except a thread
' abort, which is rethrown unchanged. The column lists, placeholders and parameters of all three
' statements must be edited together when a column is added or renamed.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.Data.SqlClient
Imports Valtatia.Logging

Partial Public NotInheritable Class clsDbSales

#Region " Field name constants "
#End Region

    ''' <summary>
    ''' Inserts a record into the Sales table for a given row, for a table with only auto keys
    ''' </summary>
    ''' <param name="scConnection">Open SQL Connection</param>
    ''' <param name="stTransaction">Open SQL Transaction object</param>
    ''' <param name="drRow">DataRow containing the data to insert</param>
    ''' <remarks>
    ''' CAUTION: Any primary key value will be ignored; the auto key value will be written back to the data row by this function
    ''' </remarks>
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction,
                                     ByVal drRow As clsDrSales)
        ' The trace object wraps the whole body so both catch blocks can log to it, and the Using
        ' disposes it whether the insert succeeds or throws.
        Using tcFunc As New TraceObject()
            ' Nothing here commits or rolls back. On failure the caller's transaction still holds
            ' any earlier work, and rolling it back is left to the caller.
            Try
                ' fldSaleID is left out so the database generates the key. The column list and the
                ' VALUES list must match in count and order, and each @name must have a parameter
                ' added below, or SQL Server rejects the statement. Adding a column therefore
                ' takes three edits: the bracketed name, its placeholder, and its Parameters.Add
                ' line.
                Const SQL As String = "INSERT INTO [Sales] (" _
                                   & "[fldSaleDateTime], " _
                                   & "[fldOperatorCode], " _
                                   & "[fldCustomerID], " _
                                   & "[fldSaleMoneyReceived], " _
                                   & "[fldDiscountResonID], " _
                                   & "[fldDiscountTypeID], " _
                                   & "[fldSaleDiscount], " _
                                   & "[fldSaleInvoiceNumber], " _
                                   & "[fldSaleMarkDown], " _
                                   & "[fldSaleComputerName], " _
                                   & "[fldSalesShiftID], " _
                                   & "[fldSaleGrandTotalEx], " _
                                   & "[fldSaleHoldComment], " _
                                   & "[fldSaledHold], " _
                                   & "[fldSalePostcode], " _
                                   & "[fldSaleComplete], " _
                                   & "[fldSaleInTender], " _
                                   & "[fldSaleTaxTotal], " _
                                   & "[fldSaleExported], " _
                                   & "[SaleNotes], " _
                                   & "[SaleInTenderTimestampUtc], " _
                                   & "[TableID], " _
                                   & "[LoyaltyCardID], " _
                                   & "[LastExportError], " _
                                   & "[SmsOrderID]" _
                                   & ") VALUES (" _
                                   & "@fldSaleDateTime, " _
                                   & "@fldOperatorCode, " _
                                   & "@fldCustomerID, " _
                                   & "@fldSaleMoneyReceived, " _
                                   & "@fldDiscountResonID, " _
                                   & "@fldDiscountTypeID, " _
                                   & "@fldSaleDiscount, " _
                                   & "@fldSaleInvoiceNumber, " _
                                   & "@fldSaleMarkDown, " _
                                   & "@fldSaleComputerName, " _
                                   & "@fldSalesShiftID, " _
                                   & "@fldSaleGrandTotalEx, " _
                                   & "@fldSaleHoldComment, " _
                                   & "@fldSaledHold, " _
                                   & "@fldSalePostcode, " _
                                   & "@fldSaleComplete, " _
                                   & "@fldSaleInTender, " _
                                   & "@fldSaleTaxTotal, " _
                                   & "@fldSaleExported, " _
                                   & "@SaleNotes, " _
                                   & "@SaleInTenderTimestampUtc, " _
                                   & "@TableID, " _
                                   & "@LoyaltyCardID, " _
                                   & "@LastExportError, " _
                                   & "@SmsOrderID" _
                                   & ")"
                ' The transaction must be passed to the command. SqlClient refuses to run a
                ' command on a connection with a pending local transaction unless the command is
                ' enlisted in it.
                Using scCmd As New SqlClient.SqlCommand(SQL, scConnection, stTransaction)
                    ' The timeout is in seconds. This sets 60 in place of the default 30, and a
                    ' slower statement raises a SqlException that is wrapped below.
                    scCmd.CommandTimeout = 60

                    ' Add the parameters and set the values
                    scCmd.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = drRow(FieldNamefldSaleDateTime)
                    ' Each value is taken from the row unchanged, with no conversion from Nothing
                    ' to DBNull.Value as in Update. A missing value must already be DBNull.Value
                    ' in the row. A parameter whose Value is Nothing is reported by SQL Server as
                    ' not supplied.
                    scCmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    scCmd.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerID)
                    ' Money holds four decimal places, within about plus or minus 922 trillion.
                    scCmd.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = drRow(FieldNamefldSaleMoneyReceived)
                    scCmd.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountResonID)
                    scCmd.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountTypeID)
                    scCmd.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = drRow(FieldNamefldSaleDiscount)
                    ' No Size is given for the VarChar parameters, so SqlClient sizes each one
                    ' from the length of its value. The column definition still decides whether a
                    ' long string is accepted.
                    scCmd.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleInvoiceNumber)
                    scCmd.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = drRow(FieldNamefldSaleMarkDown)
                    scCmd.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleComputerName)
                    scCmd.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
                    scCmd.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = drRow(FieldNamefldSaleGrandTotalEx)
                    scCmd.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleHoldComment)
                    ' For Bit parameters a Boolean True is sent as 1 and False as 0.
                    scCmd.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = drRow(FieldNamefldSaledHold)
                    scCmd.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = drRow(FieldNamefldSalePostcode)
                    scCmd.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = drRow(FieldNamefldSaleComplete)
                    ' fldSaleInTender is sent as text, not as a Bit, so the row must hold a string
                    ' or DBNull here.
                    scCmd.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleInTender)
                    scCmd.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = drRow(FieldNamefldSaleTaxTotal)
                    scCmd.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = drRow(FieldNamefldSaleExported)
                    scCmd.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = drRow(FieldNameSaleNotes)
                    ' DateTime2 accepts the full .NET date range at 100-nanosecond precision,
                    ' unlike the DateTime parameter used for fldSaleDateTime.
                    scCmd.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = drRow(FieldNameSaleInTenderTimestampUtc)
                    ' UniqueIdentifier parameters take a Guid value. A row holding a string in
                    ' these columns would fail conversion when the command runs.
                    scCmd.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameTableID)
                    scCmd.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameLoyaltyCardID)
                    ' NVarChar sends Unicode text, so characters in export error messages survive.
                    ' The VarChar parameters above send non-Unicode text, which can replace
                    ' characters outside the server's code page.
                    scCmd.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = drRow(FieldNameLastExportError)
                    scCmd.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = drRow(FieldNameSmsOrderID)

                    ' The affected-row count is discarded. A constraint or trigger failure arrives
                    ' as a SqlException and is wrapped by the general catch.
                    scCmd.ExecuteNonQuery()
                End Using

                ' Retrieve the auto key from the tables that have one
                Using scCmd As New SqlClient.SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    ' This query must run on the same connection and transaction as the insert,
                    ' because @@IDENTITY is scoped to the session. It returns the last identity
                    ' value generated in that session in any scope, including one generated by a
                    ' trigger fired by the insert.
                    scCmd.CommandTimeout = 60
                    ' ExecuteScalar returns the first column of the first row. @@IDENTITY is
                    ' numeric, so a new key such as 1042 arrives as a boxed Decimal 1042 and
                    ' overwrites any key the caller put in the row. If the session has generated
                    ' no identity, the result is DBNull.
                    drRow(FieldNamefldSaleID) = scCmd.ExecuteScalar
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                ' A thread abort is only logged. The bare Throw keeps the original stack, and
                ' because this catch comes before the general one, the abort is never wrapped in
                ' an ApplicationException.
                tcFunc.Exception(exThreadAbort)
                Throw
            Catch exp As Exception
                ' Every other exception is logged first, so the trace shows the original error
                ' even if a caller later catches the wrapper.
                tcFunc.Exception(exp)
                ' The original exception becomes the InnerException. SqlException details such as
                ' error numbers stay reachable, while the message names the method and the table.
                Throw New ApplicationException("clsDbSales.InsertAutoKeys: Error inserting record to table ""Sales"": " & exp.Message, exp)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts a record into the Sales table for a given row, for a table with only manually specified (non-auto) keys
    ''' </summary>
    ''' <param name="scConnection">Open SQL Connection</param>
    ''' <param name="stTransaction">Open SQL Transaction object</param>
    ''' <param name="drRow">DataRow containing the data to insert</param>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction,
                                       ByVal drRow As clsDrSales)
        ' Same tracing and error pattern as the auto-key insert. No key is read back here because
        ' the key comes in with the row.
        Using tcFunc As New TraceObject()
            ' As with the auto-key insert, the caller's transaction is neither committed nor
            ' rolled back here.
            Try
                ' The only difference from the auto-key statement is fldSaleID at the head of both
                ' lists. The row must already carry a key that no existing sale uses; a duplicate
                ' raises a SqlException that is wrapped below.
                Const SQL As String = "INSERT INTO [Sales] (" _
                                   & "[fldSaleID], " _
                                   & "[fldSaleDateTime], " _
                                   & "[fldOperatorCode], " _
                                   & "[fldCustomerID], " _
                                   & "[fldSaleMoneyReceived], " _
                                   & "[fldDiscountResonID], " _
                                   & "[fldDiscountTypeID], " _
                                   & "[fldSaleDiscount], " _
                                   & "[fldSaleInvoiceNumber], " _
                                   & "[fldSaleMarkDown], " _
                                   & "[fldSaleComputerName], " _
                                   & "[fldSalesShiftID], " _
                                   & "[fldSaleGrandTotalEx], " _
                                   & "[fldSaleHoldComment], " _
                                   & "[fldSaledHold], " _
                                   & "[fldSalePostcode], " _
                                   & "[fldSaleComplete], " _
                                   & "[fldSaleInTender], " _
                                   & "[fldSaleTaxTotal], " _
                                   & "[fldSaleExported], " _
                                   & "[SaleNotes], " _
                                   & "[SaleInTenderTimestampUtc], " _
                                   & "[TableID], " _
                                   & "[LoyaltyCardID], " _
                                   & "[LastExportError], " _
                                   & "[SmsOrderID]" _
                                   & ") VALUES (" _
                                   & "@fldSaleID, " _
                                   & "@fldSaleDateTime, " _
                                   & "@fldOperatorCode, " _
                                   & "@fldCustomerID, " _
                                   & "@fldSaleMoneyReceived, " _
                                   & "@fldDiscountResonID, " _
                                   & "@fldDiscountTypeID, " _
                                   & "@fldSaleDiscount, " _
                                   & "@fldSaleInvoiceNumber, " _
                                   & "@fldSaleMarkDown, " _
                                   & "@fldSaleComputerName, " _
                                   & "@fldSalesShiftID, " _
                                   & "@fldSaleGrandTotalEx, " _
                                   & "@fldSaleHoldComment, " _
                                   & "@fldSaledHold, " _
                                   & "@fldSalePostcode, " _
                                   & "@fldSaleComplete, " _
                                   & "@fldSaleInTender, " _
                                   & "@fldSaleTaxTotal, " _
                                   & "@fldSaleExported, " _
                                   & "@SaleNotes, " _
                                   & "@SaleInTenderTimestampUtc, " _
                                   & "@TableID, " _
                                   & "@LoyaltyCardID, " _
                                   & "@LastExportError, " _
                                   & "@SmsOrderID" _
                                   & ")"
                ' Enlisting the caller's transaction is again required. It lets this insert be
                ' rolled back together with the caller's other work.
                Using scCmd As New SqlClient.SqlCommand(SQL, scConnection, stTransaction)
                    ' Same 60-second limit as the other statements in this class.
                    scCmd.CommandTimeout = 60

                    ' Add the parameters and set the values
                    scCmd.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = drRow(FieldNamefldSaleID)
                    ' SQL DateTime covers 1753-01-01 to 9999-12-31. A row value outside that
                    ' range, such as an uninitialised 0001-01-01, fails when the command runs, not
                    ' when the parameter is added.
                    scCmd.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = drRow(FieldNamefldSaleDateTime)
                    ' SmallInt matches the Short range, from -32768 to 32767.
                    scCmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    scCmd.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerID)
                    scCmd.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = drRow(FieldNamefldSaleMoneyReceived)
                    scCmd.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountResonID)
                    scCmd.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountTypeID)
                    scCmd.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = drRow(FieldNamefldSaleDiscount)
                    scCmd.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleInvoiceNumber)
                    scCmd.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = drRow(FieldNamefldSaleMarkDown)
                    scCmd.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleComputerName)
                    scCmd.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
                    scCmd.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = drRow(FieldNamefldSaleGrandTotalEx)
                    scCmd.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleHoldComment)
                    scCmd.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = drRow(FieldNamefldSaledHold)
                    scCmd.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = drRow(FieldNamefldSalePostcode)
                    scCmd.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = drRow(FieldNamefldSaleComplete)
                    scCmd.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleInTender)
                    scCmd.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = drRow(FieldNamefldSaleTaxTotal)
                    scCmd.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = drRow(FieldNamefldSaleExported)
                    scCmd.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = drRow(FieldNameSaleNotes)
                    scCmd.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = drRow(FieldNameSaleInTenderTimestampUtc)
                    scCmd.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameTableID)
                    scCmd.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameLoyaltyCardID)
                    scCmd.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = drRow(FieldNameLastExportError)
                    ' The parameter order here does not matter, since SqlClient binds by name.
                    ' Only the names must match the placeholders in the SQL text.
                    scCmd.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = drRow(FieldNameSmsOrderID)

                    ' The statement's success is the method's only result. The key already in the
                    ' row is taken as the stored key.
                    scCmd.ExecuteNonQuery()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                ' Logged and rethrown unwrapped, as in the auto-key insert.
                tcFunc.Exception(exThreadAbort)
                Throw
            Catch exp As Exception
                tcFunc.Exception(exp)
                ' The wrapper message carries the prefix given here. Log searches should use this
                ' text rather than the method's declared name.
                Throw New ApplicationException("clsDbSales.Insert: Error inserting record to table ""Sales"": " & exp.Message, exp)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Updates a record in the Sales table for given values
    ''' </summary>
    ''' <param name="lngfldSaleID">Value to set field fldSaleID to for this record</param>
    ''' <param name="dtfldSaleDateTime">Value to set field fldSaleDateTime to for this record</param>
    ''' <param name="shtfldOperatorCode">Value to set field fldOperatorCode to for this record</param>
    ''' <param name="lngfldCustomerID">Value to set field fldCustomerID to for this record</param>
    ''' <param name="decfldSaleMoneyReceived">Value to set field fldSaleMoneyReceived to for this record</param>
    ''' <param name="lngfldDiscountResonID">Value to set field fldDiscountResonID to for this record</param>
    ''' <param name="lngfldDiscountTypeID">Value to set field fldDiscountTypeID to for this record</param>
    ''' <param name="decfldSaleDiscount">Value to set field fldSaleDiscount to for this record</param>
    ''' <param name="strfldSaleInvoiceNumber">Value to set field fldSaleInvoiceNumber to for this record</param>
    ''' <param name="decfldSaleMarkDown">Value to set field fldSaleMarkDown to for this record</param>
    ''' <param name="strfldSaleComputerName">Value to set field fldSaleComputerName to for this record</param>
    ''' <param name="lngfldSalesShiftID">Value to set field fldSalesShiftID to for this record</param>
    ''' <param name="decfldSaleGrandTotalEx">Value to set field fldSaleGrandTotalEx to for this record</param>
    ''' <param name="strfldSaleHoldComment">Value to set field fldSaleHoldComment to for this record</param>
    ''' <param name="blnfldSaledHold">Value to set field fldSaledHold to for this record</param>
    ''' <param name="strfldSalePostcode">Value to set field fldSalePostcode to for this record</param>
    ''' <param name="blnfldSaleComplete">Value to set field fldSaleComplete to for this record</param>
    ''' <param name="strfldSaleInTender">Value to set field fldSaleInTender to for this record</param>
    ''' <param name="decfldSaleTaxTotal">Value to set field fldSaleTaxTotal to for this record</param>
    ''' <param name="blnfldSaleExported">Value to set field fldSaleExported to for this record</param>
    Friend Shared Sub Update(ByVal lngfldSaleID As Long, _
                             ByVal dtfldSaleDateTime As Date, _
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
                             ByVal guidTableID As System.Guid?, _
                             ByVal guidLoyaltyCardID As System.Guid?, _
                             ByVal strLastExportError As String, _
                             ByVal intSmsOrderID As Integer?)
        ' Every non-key column is overwritten, with no partial update. To change one field, the
        ' caller must pass the current values of all the others, because a Nothing argument writes
        ' NULL into that column.
        Using tcFunc As New TraceObject()
            ' Unlike the inserts, a failure here leaves nothing for a caller to roll back. The
            ' single statement either applies or does not.
            Try
                ' The row is chosen only by fldSaleID, and the key itself is never changed. Each
                ' placeholder here needs exactly one matching parameter below, including
                ' @fldSaleID used in the WHERE clause.
                Const SQL As String = "UPDATE [Sales] SET " _
                                    & "[fldSaleDateTime] = @fldSaleDateTime, " _
                                    & "[fldOperatorCode] = @fldOperatorCode, " _
                                    & "[fldCustomerID] = @fldCustomerID, " _
                                    & "[fldSaleMoneyReceived] = @fldSaleMoneyReceived, " _
                                    & "[fldDiscountResonID] = @fldDiscountResonID, " _
                                    & "[fldDiscountTypeID] = @fldDiscountTypeID, " _
                                    & "[fldSaleDiscount] = @fldSaleDiscount, " _
                                    & "[fldSaleInvoiceNumber] = @fldSaleInvoiceNumber, " _
                                    & "[fldSaleMarkDown] = @fldSaleMarkDown, " _
                                    & "[fldSaleComputerName] = @fldSaleComputerName, " _
                                    & "[fldSalesShiftID] = @fldSalesShiftID, " _
                                    & "[fldSaleGrandTotalEx] = @fldSaleGrandTotalEx, " _
                                    & "[fldSaleHoldComment] = @fldSaleHoldComment, " _
                                    & "[fldSaledHold] = @fldSaledHold, " _
                                    & "[fldSalePostcode] = @fldSalePostcode, " _
                                    & "[fldSaleComplete] = @fldSaleComplete, " _
                                    & "[fldSaleInTender] = @fldSaleInTender, " _
                                    & "[fldSaleTaxTotal] = @fldSaleTaxTotal, " _
                                    & "[fldSaleExported] = @fldSaleExported, " _
                                    & "[SaleNotes] = @SaleNotes, " _
                                    & "[SaleInTenderTimestampUtc] = @SaleInTenderTimestampUtc, " _
                                    & "[TableID] = @TableID, " _
                                    & "[LoyaltyCardID] = @LoyaltyCardID, " _
                                    & "[LastExportError] = @LastExportError, " _
                                    & "[SmsOrderID] = @SmsOrderID " _
                                    & "WHERE [fldSaleID] = @fldSaleID"
                ' A fresh connection means this update is not part of any transaction the insert
                ' methods use, and it commits as soon as ExecuteNonQuery returns. If another open
                ' transaction holds a lock on the same sale row, this connection can wait until
                ' the 60-second timeout.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' A bad connection string or an unreachable server throws here and is wrapped
                    ' by the general catch like any statement failure.
                    scConnection.Open()
                    ' No transaction is passed, so the command runs in autocommit mode on its own
                    ' connection.
                    Using scCmd As New SqlClient.SqlCommand(SQL, scConnection)
                        scCmd.CommandTimeout = 60

                        ' The key, fldSaleDateTime, fldCustomerID and fldSaleMoneyReceived come
                        ' from non-nullable types, so this method can never write NULL to those
                        ' columns.
                        scCmd.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID
                        ' A default Date argument (0001-01-01) lies below the SQL DateTime minimum
                        ' of 1753-01-01 and makes the update fail with a wrapped exception.
                        scCmd.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = dtfldSaleDateTime
                        ' Every nullable argument follows this pattern: Nothing becomes
                        ' DBNull.Value, because a parameter whose Value is Nothing would be
                        ' reported as not supplied. For example, Nothing writes NULL to
                        ' fldOperatorCode, while 7 writes smallint 7.
                        If shtfldOperatorCode Is Nothing Then
                            scCmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = DBNull.Value
                        Else
                            ' Boxing a Short? that has a value yields the underlying Short, so
                            ' SqlClient receives a plain number.
                            scCmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                        End If
                        ' fldCustomerID is always written, so a sale cannot be detached from its
                        ' customer through this method.
                        scCmd.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
                        scCmd.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = decfldSaleMoneyReceived
                        If lngfldDiscountResonID Is Nothing Then
                            scCmd.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
                        End If
                        If lngfldDiscountTypeID Is Nothing Then
                            scCmd.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
                        End If
                        ' A discount of Nothing stores NULL, while 0D stores 0.00. Readers of the
                        ' table see these as different states.
                        If decfldSaleDiscount Is Nothing Then
                            scCmd.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = decfldSaleDiscount
                        End If
                        ' For strings only Nothing becomes NULL. An empty string is stored as an
                        ' empty string, so an empty invoice number and a missing one end up
                        ' different in the table.
                        If strfldSaleInvoiceNumber Is Nothing Then
                            scCmd.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = strfldSaleInvoiceNumber
                        End If
                        If decfldSaleMarkDown Is Nothing Then
                            scCmd.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = decfldSaleMarkDown
                        End If
                        If strfldSaleComputerName Is Nothing Then
                            scCmd.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = strfldSaleComputerName
                        End If
                        If lngfldSalesShiftID Is Nothing Then
                            scCmd.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                        End If
                        If decfldSaleGrandTotalEx Is Nothing Then
                            scCmd.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = decfldSaleGrandTotalEx
                        End If
                        If strfldSaleHoldComment Is Nothing Then
                            scCmd.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = strfldSaleHoldComment
                        End If
                        ' A Boolean? with a value is sent as bit 1 or 0, and Nothing as NULL, so a
                        ' bit column can hold three states after this update.
                        If blnfldSaledHold Is Nothing Then
                            scCmd.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = blnfldSaledHold
                        End If
                        If strfldSalePostcode Is Nothing Then
                            scCmd.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = strfldSalePostcode
                        End If
                        If blnfldSaleComplete Is Nothing Then
                            scCmd.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = blnfldSaleComplete
                        End If
                        ' fldSaleInTender is sent as VarChar text, following the same
                        ' Nothing-to-NULL rule as the other strings.
                        If strfldSaleInTender Is Nothing Then
                            scCmd.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = strfldSaleInTender
                        End If
                        If decfldSaleTaxTotal Is Nothing Then
                            scCmd.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = decfldSaleTaxTotal
                        End If
                        If blnfldSaleExported Is Nothing Then
                            scCmd.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = blnfldSaleExported
                        End If
                        If strSaleNotes Is Nothing Then
                            scCmd.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = strSaleNotes
                        End If
                        ' DateTime2 accepts any .NET Date, so unlike fldSaleDateTime this
                        ' timestamp has no 1753 lower bound. The UTC kind is not checked or
                        ' converted here.
                        If dtSaleInTenderTimestampUtc Is Nothing Then
                            scCmd.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = dtSaleInTenderTimestampUtc
                        End If
                        ' A Guid? with a value is sent as a UniqueIdentifier, and Nothing clears
                        ' the table link.
                        If guidTableID Is Nothing Then
                            scCmd.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = guidTableID
                        End If
                        If guidLoyaltyCardID Is Nothing Then
                            scCmd.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = guidLoyaltyCardID
                        End If
                        ' NVarChar keeps Unicode characters in the error text, where the VarChar
                        ' columns would send non-Unicode text.
                        If strLastExportError Is Nothing Then
                            scCmd.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = strLastExportError
                        End If
                        ' An Integer? must fit in 32 bits, matching the Int column type used for
                        ' this parameter.
                        If intSmsOrderID Is Nothing Then
                            scCmd.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = intSmsOrderID
                        End If

                        ' The affected-row count is discarded. If no sale has the given fldSaleID,
                        ' zero rows change and the method returns normally without any error.
                        scCmd.ExecuteNonQuery()
                    End Using
                    ' Closing here returns the connection to the pool straight away. If an
                    ' exception skips this line, disposal at End Using still closes the
                    ' connection.
                    scConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                ' A thread abort is logged and rethrown with its stack unchanged. It is handled
                ' before the general catch so it is never wrapped.
                tcFunc.Exception(exThreadAbort)
                Throw
            Catch exp As Exception
                ' Other failures, including open, timeout and conversion errors, are logged here
                ' before being wrapped.
                tcFunc.Exception(exp)
                ' The wrapper keeps the original exception as its InnerException, and its message
                ' names the method and the table for the logs.
                Throw New ApplicationException("clsDbSales.Update: Error updating record in table ""Sales"": " & exp.Message, exp)
            End Try
        End Using
    End Sub

End Class
