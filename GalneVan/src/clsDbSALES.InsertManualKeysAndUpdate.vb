' Writes rows of the SQL Server [SALES] table through parameterised commands from
' System.Data.SqlClient. InsertManualKeys adds a complete row whose fldSaleID comes from the
' caller. It runs on a connection and transaction that the caller has already opened and begun,
' and the caller must later commit or roll that transaction back. The three Update overloads
' rewrite the row matched by fldSaleID; they take the new values as typed arguments, as a
' clsDrSALES row, or as a caller-built list of SqlParameter objects whose names pick the columns.
' Each Update opens its own connection from g_strConnectionString. Every method runs inside a
' TraceObject scope, uses a 5-second command timeout, and wraps any failure other than a thread
' abort in an ApplicationException that keeps the original as InnerException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSALES

    ''' <summary>Inserts a record into the [SALES] table in the database.</summary>
    ''' <param name="scConnection">The connection to use to copy the data to the table.</param>
    ''' <param name="stTransaction">The transaction governing this insertion.</param>
    ''' <param name="drRow">2-part result set data row containing information about record to insert.</param>
    ''' <remarks></remarks>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, _
     ByVal stTransaction As SqlTransaction, _
     ByVal drRow As clsDbSALES.clsDrSALES)

        ' poTrace lives for the whole call so that both catch blocks can hand it the exception,
        ' and the Using disposes it even when the exception is rethrown.
        Using poTrace As TraceObject = New TraceObject()
            Try

                ' The column list and the VALUES list must stay in the same order, and each @name
                ' must match a parameter added below. fldSaleID is listed explicitly, so the key
                ' stored is whatever the row carries rather than one the server produces.
                Const strSQL As String = "" & _
                 "INSERT INTO " & _
                 "[SALES] " & _
                 "([fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], " & _
                 "[fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], " & _
                 "[fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], " & _
                 "[fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal]) " & _
                 "VALUES " & _
                 "(@fldSaleID, @fldSaleDateTime, @fldOperatorCode, @fldCustomerID, @fldSaleMoneyReceived, " & _
                 "@fldDiscountResonID, @fldDiscountTypeID, @fldSaleDiscount, @fldSaleInvoiceNumber, @fldSaleMarkDown, " & _
                 "@fldSaleComputerName, @fldSaledHold, @fldSaleHoldComment, @fldSalesShiftID, @fldSaleGrandTotalEx, " & _
                 "@fldSalePostcode, @fldSaleComplete, @fldSaleInTender, @fldSaleTaxTotal)"
                ' The command is bound to the caller's connection and transaction, and this method
                ' neither opens nor closes the connection. The connection must therefore already
                ' be open, and the insert only becomes permanent when the caller commits
                ' stTransaction.
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Five seconds; a slower statement fails with a SqlException, which the
                    ' generic catch below wraps like any other error.
                    scCommand.CommandTimeout = 5

                    ' Each value is passed exactly as drRow's indexer returns it, with no check or
                    ' conversion here. The SqlDbType given fixes how SqlClient sends the value,
                    ' and a value of an unsuitable kind fails only when the command executes.
                    scCommand.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = drRow(FieldNamefldSaleID)
                    scCommand.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = drRow(FieldNamefldSaleDateTime)
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    scCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerID)
                    scCommand.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = drRow(FieldNamefldSaleMoneyReceived)
                    scCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountResonID)
                    scCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountTypeID)
                    scCommand.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = drRow(FieldNamefldSaleDiscount)
                    ' No size is set on VarChar parameters, so SqlClient derives it from each
                    ' value's length; the column definition still limits what the server accepts.
                    scCommand.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleInvoiceNumber)
                    scCommand.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = drRow(FieldNamefldSaleMarkDown)
                    scCommand.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleComputerName)
                    scCommand.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = drRow(FieldNamefldSaledHold)
                    scCommand.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleHoldComment)
                    scCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
                    scCommand.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = drRow(FieldNamefldSaleGrandTotalEx)
                    scCommand.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = drRow(FieldNamefldSalePostcode)
                    scCommand.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = drRow(FieldNamefldSaleComplete)
                    scCommand.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleInTender)
                    scCommand.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = drRow(FieldNamefldSaleTaxTotal)

                    ' The affected-row count is not read. A failure such as a duplicate key
                    ' arrives as a SqlException and goes to the generic catch.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch thrdAbortEx As Threading.ThreadAbortException
                ' Caught before the generic handler so that a thread abort is traced and then
                ' rethrown as itself, with its stack intact, instead of being wrapped in an
                ' ApplicationException.
                poTrace.Exception(thrdAbortEx)
                Throw
            Catch excError As Exception
                poTrace.Exception(excError)
                ' The message puts the method and table in front of the underlying error text, and
                ' excError is kept as InnerException so callers can still inspect the original
                ' SqlException.
                Throw New ApplicationException("clsDbSALES.Insert: Error inserting record to table ""SALES"": " & excError.Message, excError)
            End Try
        End Using

    End Sub

    ''' <summary>Updates a record in the [SALES] table in the database.</summary>
    ''' <param name="lngfldSaleID">Key field.</param>
    ''' <param name="dtfldSaleDateTime"></param>
    ''' <param name="shtfldOperatorCode"></param>
    ''' <param name="lngfldCustomerID"></param>
    ''' <param name="decfldSaleMoneyReceived"></param>
    ''' <param name="lngfldDiscountResonID"></param>
    ''' <param name="lngfldDiscountTypeID"></param>
    ''' <param name="decfldSaleDiscount"></param>
    ''' <param name="strfldSaleInvoiceNumber"></param>
    ''' <param name="decfldSaleMarkDown"></param>
    ''' <param name="strfldSaleComputerName"></param>
    ''' <param name="blnfldSaledHold"></param>
    ''' <param name="strfldSaleHoldComment"></param>
    ''' <param name="lngfldSalesShiftID"></param>
    ''' <param name="decfldSaleGrandTotalEx"></param>
    ''' <param name="strfldSalePostcode"></param>
    ''' <param name="blnfldSaleComplete"></param>
    ''' <param name="strfldSaleInTender"></param>
    ''' <param name="decfldSaleTaxTotal"></param>
    ''' <remarks></remarks>
    Friend Shared Sub Update(ByVal lngfldSaleID As Int64, ByVal dtfldSaleDateTime As Date, ByVal shtfldOperatorCode As Int16?, ByVal lngfldCustomerID As Int64, ByVal decfldSaleMoneyReceived As Decimal?, _
           ByVal lngfldDiscountResonID As Int64?, ByVal lngfldDiscountTypeID As Int64?, ByVal decfldSaleDiscount As Decimal?, ByVal strfldSaleInvoiceNumber As String, ByVal decfldSaleMarkDown As Decimal?, _
           ByVal strfldSaleComputerName As String, ByVal blnfldSaledHold As Boolean?, ByVal strfldSaleHoldComment As String, ByVal lngfldSalesShiftID As Int64?, ByVal decfldSaleGrandTotalEx As Decimal?, _
           ByVal strfldSalePostcode As String, ByVal blnfldSaleComplete As Boolean?, ByVal strfldSaleInTender As String, ByVal decfldSaleTaxTotal As Decimal?)

        ' Uses the same tracing and error-wrapping pattern as InsertManualKeys; only the
        ' connection handling and the way values are supplied differ.
        Using poTrace As TraceObject = New TraceObject()
            Try
                ' Every non-key column is overwritten, so a caller that wants to keep a current
                ' value must pass it back in. fldSaleID appears only in the WHERE clause and is
                ' never changed by this statement.
                Const strSQL As String = "" & _
                 "UPDATE " & _
                 "[SALES] " & _
                 "SET " & _
                 "[fldSaleDateTime] = @fldSaleDateTime, " & _
                 "[fldOperatorCode] = @fldOperatorCode, " & _
                 "[fldCustomerID] = @fldCustomerID, " & _
                 "[fldSaleMoneyReceived] = @fldSaleMoneyReceived, " & _
                 "[fldDiscountResonID] = @fldDiscountResonID, " & _
                 "[fldDiscountTypeID] = @fldDiscountTypeID, " & _
                 "[fldSaleDiscount] = @fldSaleDiscount, " & _
                 "[fldSaleInvoiceNumber] = @fldSaleInvoiceNumber, " & _
                 "[fldSaleMarkDown] = @fldSaleMarkDown, " & _
                 "[fldSaleComputerName] = @fldSaleComputerName, " & _
                 "[fldSaledHold] = @fldSaledHold, " & _
                 "[fldSaleHoldComment] = @fldSaleHoldComment, " & _
                 "[fldSalesShiftID] = @fldSalesShiftID, " & _
                 "[fldSaleGrandTotalEx] = @fldSaleGrandTotalEx, " & _
                 "[fldSalePostcode] = @fldSalePostcode, " & _
                 "[fldSaleComplete] = @fldSaleComplete, " & _
                 "[fldSaleInTender] = @fldSaleInTender, " & _
                 "[fldSaleTaxTotal] = @fldSaleTaxTotal " & _
                 "WHERE " & _
                 "[fldSaleID] = @fldSaleID"
                ' A fresh connection is opened for each call and no SqlTransaction is attached.
                ' This update is therefore not part of any transaction passed to InsertManualKeys
                ' and takes effect as soon as it executes.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' Same five-second limit as the insert.
                        scCommand.CommandTimeout = 5

                        ' Add parameters and values.
                        scCommand.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID
                        ' dtfldSaleDateTime is not nullable, so it is always sent. SQL DateTime
                        ' only covers dates from 1753 onward, so an unset Date (1 January of year
                        ' 1) fails when the command runs.
                        scCommand.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = dtfldSaleDateTime
                        ' For a nullable argument, Is Nothing means no value. Assigning Nothing to
                        ' Value would make SqlClient treat the parameter as not supplied and fail
                        ' the command, so DBNull.Value is sent instead and the column is set to
                        ' SQL NULL. For example, shtfldOperatorCode = Nothing stores NULL, while 7
                        ' stores 7.
                        If shtfldOperatorCode Is Nothing Then
                            scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                        End If
                        ' lngfldCustomerID is a plain Int64 with no null branch, so this column
                        ' always receives a number; a default of 0 is written as 0, not NULL.
                        scCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
                        If decfldSaleMoneyReceived Is Nothing Then
                            scCommand.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = decfldSaleMoneyReceived
                        End If
                        If lngfldDiscountResonID Is Nothing Then
                            scCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
                        End If
                        If lngfldDiscountTypeID Is Nothing Then
                            scCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
                        End If
                        If decfldSaleDiscount Is Nothing Then
                            scCommand.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = decfldSaleDiscount
                        End If
                        ' Strings use the same test: Nothing becomes SQL NULL, while an empty
                        ' string is sent as an empty varchar, so the two stay distinct in the
                        ' table.
                        If strfldSaleInvoiceNumber Is Nothing Then
                            scCommand.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = strfldSaleInvoiceNumber
                        End If
                        If decfldSaleMarkDown Is Nothing Then
                            scCommand.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = decfldSaleMarkDown
                        End If
                        If strfldSaleComputerName Is Nothing Then
                            scCommand.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = strfldSaleComputerName
                        End If
                        ' A Boolean? with a value goes to the Bit column as 1 for True and 0 for
                        ' False; a Boolean? without a value gives NULL.
                        If blnfldSaledHold Is Nothing Then
                            scCommand.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = blnfldSaledHold
                        End If
                        If strfldSaleHoldComment Is Nothing Then
                            scCommand.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = strfldSaleHoldComment
                        End If
                        If lngfldSalesShiftID Is Nothing Then
                            scCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                        End If
                        If decfldSaleGrandTotalEx Is Nothing Then
                            scCommand.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = decfldSaleGrandTotalEx
                        End If
                        If strfldSalePostcode Is Nothing Then
                            scCommand.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = strfldSalePostcode
                        End If
                        If blnfldSaleComplete Is Nothing Then
                            scCommand.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = blnfldSaleComplete
                        End If
                        If strfldSaleInTender Is Nothing Then
                            scCommand.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = strfldSaleInTender
                        End If
                        If decfldSaleTaxTotal Is Nothing Then
                            scCommand.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = decfldSaleTaxTotal
                        End If

                        ' ExecuteNonQuery's row count is ignored, so an fldSaleID that matches no
                        ' row updates nothing and raises no error.
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' Returns the connection promptly. If an exception skips this line, disposal
                    ' at End Using still closes it.
                    scConnection.Close()
                End Using
            Catch thrdAbortEx As Threading.ThreadAbortException
                poTrace.Exception(thrdAbortEx)
                Throw
            Catch excError As Exception
                poTrace.Exception(excError)
                ' Wrapped the same way as in the insert, with the original exception kept as
                ' InnerException.
                Throw New ApplicationException("clsDbSALES.Update: Error updating record in table ""SALES"": " & excError.Message, excError)
            End Try
        End Using

    End Sub

    ''' <summary>Update a record in the [SALES] table in the database. This overload uses values contained in the
    '''  <i>drRow</i> parameter to fill the update query and its parameters.</summary>
    ''' <param name="drRow">2-part result set datarow containing the information to update the record with.</param>
    ''' <remarks></remarks>
    Friend Shared Sub Update(ByVal drRow As clsDbSALES.clsDrSALES)

        ' Unlike the typed overload, null handling is left to the row. Whatever drRow yields for
        ' each field is assigned to Value unchanged, with no Nothing-to-DBNull mapping.
        Using poTrace As TraceObject = New TraceObject()
            Try

                ' This is the same statement text as in the typed overload, setting all 18 non-key
                ' columns, so a change to the column list must be made in both places and in the
                ' parameters each adds.
                Const strSQL As String = "" & _
                 "UPDATE " & _
                 "[SALES] " & _
                 "SET " & _
                 "[fldSaleDateTime] = @fldSaleDateTime, " & _
                 "[fldOperatorCode] = @fldOperatorCode, " & _
                 "[fldCustomerID] = @fldCustomerID, " & _
                 "[fldSaleMoneyReceived] = @fldSaleMoneyReceived, " & _
                 "[fldDiscountResonID] = @fldDiscountResonID, " & _
                 "[fldDiscountTypeID] = @fldDiscountTypeID, " & _
                 "[fldSaleDiscount] = @fldSaleDiscount, " & _
                 "[fldSaleInvoiceNumber] = @fldSaleInvoiceNumber, " & _
                 "[fldSaleMarkDown] = @fldSaleMarkDown, " & _
                 "[fldSaleComputerName] = @fldSaleComputerName, " & _
                 "[fldSaledHold] = @fldSaledHold, " & _
                 "[fldSaleHoldComment] = @fldSaleHoldComment, " & _
                 "[fldSalesShiftID] = @fldSalesShiftID, " & _
                 "[fldSaleGrandTotalEx] = @fldSaleGrandTotalEx, " & _
                 "[fldSalePostcode] = @fldSalePostcode, " & _
                 "[fldSaleComplete] = @fldSaleComplete, " & _
                 "[fldSaleInTender] = @fldSaleInTender, " & _
                 "[fldSaleTaxTotal] = @fldSaleTaxTotal " & _
                 "WHERE " & _
                 "[fldSaleID] = @fldSaleID"
                ' Opens its own connection like the typed overload, so this write is not part of
                ' any transaction a caller holds on another connection.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' Same five-second limit. The key parameter below also comes from drRow,
                        ' so the record updated is the one whose fldSaleID the row holds; changing
                        ' that field in the row targets a different record rather than renaming
                        ' the key.
                        scCommand.CommandTimeout = 5

                        ' Add parameters and values (using supplied Data Row).
                        scCommand.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = drRow(FieldNamefldSaleID)
                        scCommand.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = drRow(FieldNamefldSaleDateTime)
                        scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                        scCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerID)
                        scCommand.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = drRow(FieldNamefldSaleMoneyReceived)
                        scCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountResonID)
                        scCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountTypeID)
                        scCommand.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = drRow(FieldNamefldSaleDiscount)
                        scCommand.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleInvoiceNumber)
                        scCommand.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = drRow(FieldNamefldSaleMarkDown)
                        scCommand.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleComputerName)
                        scCommand.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = drRow(FieldNamefldSaledHold)
                        scCommand.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleHoldComment)
                        scCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
                        scCommand.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = drRow(FieldNamefldSaleGrandTotalEx)
                        scCommand.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = drRow(FieldNamefldSalePostcode)
                        scCommand.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = drRow(FieldNamefldSaleComplete)
                        scCommand.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleInTender)
                        scCommand.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = drRow(FieldNamefldSaleTaxTotal)

                        ' As in the typed overload, a row whose key matches nothing leaves the
                        ' table unchanged and raises no error.
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' Closes the connection early; End Using still disposes it when an exception
                    ' skips this line.
                    scConnection.Close()
                End Using
            Catch thrdAbortEx As Threading.ThreadAbortException
                poTrace.Exception(thrdAbortEx)
                Throw
            Catch excError As Exception
                poTrace.Exception(excError)
                ' The original exception is kept as InnerException, under the same message prefix
                ' as the typed overload.
                Throw New ApplicationException("clsDbSALES.Update: Error updating record in table ""SALES"": " & excError.Message, excError)
            End Try
        End Using

    End Sub

    ''' <summary>Updates a record in the [SALES] table in the database. This overload uses an array of parameters
    '''  and values to update the selected record from.</summary>
    ''' <param name="lngfldSaleID">Value to key search on for update.</param>
    ''' <param name="aspParams">Array of parameter values to update with.</param>
    ''' <remarks></remarks>
    Friend Shared Sub Update(ByVal lngfldSaleID As Int64, ByVal ParamArray aspParams() As SqlParameter)

        ' The statement is built at run time because the set of columns depends on which
        ' parameters the caller passes.
        Dim strSQL As String
        ' Collects one "[column] = @column" fragment per parameter, in the order the caller gave
        ' them.
        Dim astrParamList As New List(Of String)

        ' Follows the same trace-and-wrap pattern as the other overloads.
        Using poTrace As TraceObject = New TraceObject()
            Try
                ' Check that parameters all have a leading '@' character.
                For Each spParam As SqlParameter In aspParams
                    ' Names without '@' are rejected before any connection is opened. The
                    ' ApplicationException thrown here is caught by the generic handler below and
                    ' wrapped again with the update message prefix. The column written is the
                    ' parameter name minus its leading '@', so the name must match a [SALES]
                    ' column exactly.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Add [F] = @F to param list
                    astrParamList.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next spParam

                ' For parameters @fldSaleComplete and @fldSaleTaxTotal, the text becomes "UPDATE
                ' [SALES] SET [fldSaleComplete] = @fldSaleComplete, [fldSaleTaxTotal] =
                ' @fldSaleTaxTotal WHERE [fldSaleID] = @fldSaleID". With an empty array the SET
                ' clause is empty, the server rejects the syntax, and the error comes back wrapped
                ' as an ApplicationException.
                strSQL = "UPDATE [SALES] SET " & String.Join(", ", astrParamList.ToArray) & " WHERE [fldSaleID] = @fldSaleID"

                ' Opens its own connection, so this update also commits independently of any
                ' caller transaction.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' Same five-second limit. The method adds only the key parameter itself;
                        ' each caller-supplied parameter must already carry its own type and
                        ' value, and a Nothing value fails as an unsupplied parameter rather than
                        ' writing NULL.
                        scCommand.CommandTimeout = 5

                        ' Add key parameter.
                        scCommand.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID

                        ' Add other parameters.
                        scCommand.Parameters.AddRange(aspParams)

                        ' The affected-row count is discarded, so an unknown fldSaleID passes
                        ' silently.
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' Explicit close before disposal, as in the other overloads.
                    scConnection.Close()
                End Using
            Catch thrdAbortEx As Threading.ThreadAbortException
                poTrace.Exception(thrdAbortEx)
                Throw
            Catch excError As Exception
                poTrace.Exception(excError)
                ' Wraps every non-abort failure, including the missing-'@' check above, with the
                ' original kept as InnerException.
                Throw New ApplicationException("clsDbSALES.Update: Error updating record in table ""SALES"": " & excError.Message, excError)
            End Try
        End Using

    End Sub

End Class
