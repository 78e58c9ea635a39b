' Writes one sale record into the SALES table, taking the values either as separate arguments or
' from a clsDrSALES row. The key is either assigned by the database or supplied by the caller.
' Each routine builds an INSERT whose bracketed column names and @-prefixed parameter names both
' come from the shared FieldName constants, binds typed parameters, and runs the command with a
' five-second timeout. The two auto-key routines then run SELECT @@Identity on the same connection
' to read back the generated key, so that query must follow the insert on that connection.
' Failures are logged through a TraceObject and rethrown as an ApplicationException with the
' original as inner exception, except thread aborts, which pass through unwrapped.
Imports System.Data.SqlClient
Imports System.Threading
Imports GalneVan.modPerformance

Partial Public NotInheritable Class clsDbSALES

    ''' <summary>
    ''' Inserts a sale with the key column left to the database and returns the key it generated.
    ''' The caller owns scConnection, which must already be open; this method neither opens nor
    ''' closes it. Nullable arguments that are Nothing are written as SQL NULL, while
    ''' dtfldSaleDateTime and lngfldCustomerID are not nullable and are always sent as given.
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal dtfldSaleDateTime As Date, ByVal shtfldOperatorCode As Nullable(Of Int16), ByVal lngfldCustomerID As Int64, ByVal decfldSaleMoneyReceived As Nullable(Of [Decimal]), ByVal lngfldDiscountResonID As Nullable(Of Int64), ByVal lngfldDiscountTypeID As Nullable(Of Int64), ByVal decfldSaleDiscount As Nullable(Of [Decimal]), ByVal strfldSaleInvoiceNumber As String, ByVal decfldSaleMarkDown As Nullable(Of [Decimal]), ByVal strfldSaleComputerName As String, ByVal blnfldSaledHold As Nullable(Of Boolean), ByVal strfldSaleHoldComment As String, ByVal lngfldSalesShiftID As Nullable(Of Int64), ByVal decfldSaleGrandTotalEx As Nullable(Of [Decimal]), ByVal strfldSalePostcode As String, ByVal blnfldSaleComplete As Nullable(Of Boolean), ByVal strfldSaleInTender As String, ByVal decfldSaleTaxTotal As Nullable(Of [Decimal])) As Int64
        ' Stays 0 until the identity query succeeds; because every catch rethrows, that 0 is never
        ' returned to a caller.
        Dim lngNewRecordID As Int64
        ' The trace object wraps the whole body, so it is disposed on both the normal path and the
        ' rethrow path, and its Exception call records a failure before it leaves the method.
        Using trace As New TraceObject()
            Try

                Dim sql As String
                ' SQL pairs the column list with the VALUES list by position, not by name, so both
                ' lists must keep the same order and count; adding a field to only one of them
                ' shifts every later value into the wrong column. The key column is absent here so
                ' the database supplies it.
                sql = "INSERT INTO [SALES] (" & _
                    "[" & FieldNamefldSaleDateTime & "], " & _
                    "[" & FieldNamefldOperatorCode & "], " & _
                    "[" & FieldNamefldCustomerID & "], " & _
                    "[" & FieldNamefldSaleMoneyReceived & "], " & _
                    "[" & FieldNamefldDiscountResonID & "], " & _
                    "[" & FieldNamefldDiscountTypeID & "], " & _
                    "[" & FieldNamefldSaleDiscount & "], " & _
                    "[" & FieldNamefldSaleInvoiceNumber & "], " & _
                    "[" & FieldNamefldSaleMarkDown & "], " & _
                    "[" & FieldNamefldSaleComputerName & "], " & _
                    "[" & FieldNamefldSaledHold & "], " & _
                    "[" & FieldNamefldSaleHoldComment & "], " & _
                    "[" & FieldNamefldSalesShiftID & "], " & _
                    "[" & FieldNamefldSaleGrandTotalEx & "], " & _
                    "[" & FieldNamefldSalePostcode & "], " & _
                    "[" & FieldNamefldSaleComplete & "], " & _
                    "[" & FieldNamefldSaleInTender & "], " & _
                    "[" & FieldNamefldSaleTaxTotal & "]) " & _
                "VALUES (@" & FieldNamefldSaleDateTime & ", " & _
                        "@" & FieldNamefldOperatorCode & ", " & _
                        "@" & FieldNamefldCustomerID & ", " & _
                        "@" & FieldNamefldSaleMoneyReceived & ", " & _
                        "@" & FieldNamefldDiscountResonID & ", " & _
                        "@" & FieldNamefldDiscountTypeID & ", " & _
                        "@" & FieldNamefldSaleDiscount & ", " & _
                        "@" & FieldNamefldSaleInvoiceNumber & ", " & _
                        "@" & FieldNamefldSaleMarkDown & ", " & _
                        "@" & FieldNamefldSaleComputerName & ", " & _
                        "@" & FieldNamefldSaledHold & ", " & _
                        "@" & FieldNamefldSaleHoldComment & ", " & _
                        "@" & FieldNamefldSalesShiftID & ", " & _
                        "@" & FieldNamefldSaleGrandTotalEx & ", " & _
                        "@" & FieldNamefldSalePostcode & ", " & _
                        "@" & FieldNamefldSaleComplete & ", " & _
                        "@" & FieldNamefldSaleInTender & ", " & _
                        "@" & FieldNamefldSaleTaxTotal & ")"

                ' Parameters are matched to the placeholders by name, so their Add order does not
                ' matter, but each name must equal "@" plus the field name used in the VALUES list
                ' or the server reports an undeclared variable.
                Using cmd As New SqlCommand(sql, scConnection)
                    ' The timeout is in seconds; an insert that waits longer, for example on a
                    ' lock held by another session, raises a SqlException that the general catch
                    ' below wraps.
                    cmd.CommandTimeout = 5
                    ' SqlDbType.DateTime has a much later lower bound than the .NET Date type, so
                    ' an unset Date (Date.MinValue) is rejected when the command executes instead
                    ' of being stored.
                    cmd.Parameters.Add("@" & FieldNamefldSaleDateTime, SqlDbType.DateTime).Value = dtfldSaleDateTime
                    ' Nothing is replaced with DBNull.Value because ADO.NET treats a parameter
                    ' whose Value is Nothing as not supplied, and the parameterized statement
                    ' would then fail; DBNull.Value is what writes SQL NULL. Every nullable
                    ' argument below follows the same pattern.
                    If shtfldOperatorCode Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldOperatorCode, SqlDbType.SmallInt).Value = DBNull.Value
                    Else
                        ' The boxed Nullable carries its Int16 value, and SmallInt spans the full
                        ' Int16 range, so no operator code can overflow here.
                        cmd.Parameters.Add("@" & FieldNamefldOperatorCode, SqlDbType.SmallInt).Value = shtfldOperatorCode
                    End If
                    ' Not nullable, so this overload always writes a customer ID and offers no way
                    ' to store NULL in that column.
                    cmd.Parameters.Add("@" & FieldNamefldCustomerID, SqlDbType.BigInt).Value = lngfldCustomerID
                    If decfldSaleMoneyReceived Is Nothing Then
                        ' Money keeps four decimal places within a range of roughly plus or minus
                        ' 922 trillion; a Decimal outside that range makes the command fail at
                        ' execution, and that error is wrapped below.
                        cmd.Parameters.Add("@" & FieldNamefldSaleMoneyReceived, SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSaleMoneyReceived, SqlDbType.Money).Value = decfldSaleMoneyReceived
                    End If
                    ' The ID arguments are Int64 and bound as BigInt, which has exactly the same
                    ' range, so any value passed fits.
                    If lngfldDiscountResonID Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldDiscountResonID, SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldDiscountResonID, SqlDbType.BigInt).Value = lngfldDiscountResonID
                    End If
                    If lngfldDiscountTypeID Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldDiscountTypeID, SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldDiscountTypeID, SqlDbType.BigInt).Value = lngfldDiscountTypeID
                    End If
                    If decfldSaleDiscount Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSaleDiscount, SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSaleDiscount, SqlDbType.Money).Value = decfldSaleDiscount
                    End If
                    ' Only Nothing becomes NULL; any other string, including one with no
                    ' characters, is stored as a value. No Size is given, so the provider sizes
                    ' the VarChar parameter from the string's length.
                    If strfldSaleInvoiceNumber Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSaleInvoiceNumber, SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSaleInvoiceNumber, SqlDbType.VarChar).Value = strfldSaleInvoiceNumber
                    End If
                    If decfldSaleMarkDown Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSaleMarkDown, SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSaleMarkDown, SqlDbType.Money).Value = decfldSaleMarkDown
                    End If
                    If strfldSaleComputerName Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSaleComputerName, SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSaleComputerName, SqlDbType.VarChar).Value = strfldSaleComputerName
                    End If
                    ' True is written as 1 and False as 0; Nothing becomes NULL, so after this
                    ' insert the column can hold any of three states.
                    If blnfldSaledHold Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSaledHold, SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSaledHold, SqlDbType.Bit).Value = blnfldSaledHold
                    End If
                    If strfldSaleHoldComment Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSaleHoldComment, SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSaleHoldComment, SqlDbType.VarChar).Value = strfldSaleHoldComment
                    End If
                    If lngfldSalesShiftID Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSalesShiftID, SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSalesShiftID, SqlDbType.BigInt).Value = lngfldSalesShiftID
                    End If
                    If decfldSaleGrandTotalEx Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSaleGrandTotalEx, SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSaleGrandTotalEx, SqlDbType.Money).Value = decfldSaleGrandTotalEx
                    End If
                    If strfldSalePostcode Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSalePostcode, SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSalePostcode, SqlDbType.VarChar).Value = strfldSalePostcode
                    End If
                    If blnfldSaleComplete Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSaleComplete, SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSaleComplete, SqlDbType.Bit).Value = blnfldSaleComplete
                    End If
                    If strfldSaleInTender Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSaleInTender, SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSaleInTender, SqlDbType.VarChar).Value = strfldSaleInTender
                    End If
                    If decfldSaleTaxTotal Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSaleTaxTotal, SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSaleTaxTotal, SqlDbType.Money).Value = decfldSaleTaxTotal
                    End If
                    ' The affected-row count is discarded; a constraint, conversion or timeout
                    ' failure surfaces as an exception instead.
                    cmd.ExecuteNonQuery()
                End Using

                ' @@Identity is the last identity value produced in this connection's session, so
                ' the query must reuse scConnection right after the insert; on a different
                ' connection it would not see the value just generated.
                Using cmd As New SqlCommand("SELECT @@Identity", scConnection)
                    cmd.CommandTimeout = 5
                    ' @@Identity comes back as a SQL numeric, delivered as a Decimal, and CType
                    ' narrows it to Int64; a returned 1042 becomes the Int64 1042. If no identity
                    ' value exists the result is DBNull, the conversion throws
                    ' InvalidCastException, and the general catch wraps it.
                    lngNewRecordID = CType(cmd.ExecuteScalar, Int64)
                End Using

            Catch ex As ThreadAbortException
                ' A thread abort is logged and rethrown as is, so it never becomes an
                ' ApplicationException. This catch has to stay ahead of the Exception catch, which
                ' would otherwise match it first.
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Every other failure is wrapped with the table name placed before the original
                ' message and the original kept as InnerException, so callers always receive the
                ' same exception type whatever failed in the data layer.
                Throw New ApplicationException("clsDbSALES.Insert: Error inserting record to table ""SALES""" & ": " & ex.Message, ex)
            End Try
        End Using
        ' Reached only after both the insert and the identity query succeeded, since each catch
        ' path rethrows.
        Return lngNewRecordID
    End Function

    ''' <summary>
    ''' Performs the same insert as the Function above, except that the caller supplies the key in
    ''' lngfldSaleID and it is written as given. No identity query follows because the caller
    ''' already knows the key. The connection is again owned by the caller and must be open.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal lngfldSaleID As Int64, ByVal dtfldSaleDateTime As Date, ByVal shtfldOperatorCode As Nullable(Of Int16), ByVal lngfldCustomerID As Int64, ByVal decfldSaleMoneyReceived As Nullable(Of [Decimal]), ByVal lngfldDiscountResonID As Nullable(Of Int64), ByVal lngfldDiscountTypeID As Nullable(Of Int64), ByVal decfldSaleDiscount As Nullable(Of [Decimal]), ByVal strfldSaleInvoiceNumber As String, ByVal decfldSaleMarkDown As Nullable(Of [Decimal]), ByVal strfldSaleComputerName As String, ByVal blnfldSaledHold As Nullable(Of Boolean), ByVal strfldSaleHoldComment As String, ByVal lngfldSalesShiftID As Nullable(Of Int64), ByVal decfldSaleGrandTotalEx As Nullable(Of [Decimal]), ByVal strfldSalePostcode As String, ByVal blnfldSaleComplete As Nullable(Of Boolean), ByVal strfldSaleInTender As String, ByVal decfldSaleTaxTotal As Nullable(Of [Decimal]))
        Using trace As New TraceObject()
            Try

                Dim sql As String
                ' This is the same column list as the auto-key insert with the key column added
                ' first, and its parameter is added in the same first position of the VALUES list
                ' so the positions still line up.
                sql = "INSERT INTO [SALES] (" & _
                    "[" & FieldNamefldSaleID & "], " & _
                    "[" & FieldNamefldSaleDateTime & "], " & _
                    "[" & FieldNamefldOperatorCode & "], " & _
                    "[" & FieldNamefldCustomerID & "], " & _
                    "[" & FieldNamefldSaleMoneyReceived & "], " & _
                    "[" & FieldNamefldDiscountResonID & "], " & _
                    "[" & FieldNamefldDiscountTypeID & "], " & _
                    "[" & FieldNamefldSaleDiscount & "], " & _
                    "[" & FieldNamefldSaleInvoiceNumber & "], " & _
                    "[" & FieldNamefldSaleMarkDown & "], " & _
                    "[" & FieldNamefldSaleComputerName & "], " & _
                    "[" & FieldNamefldSaledHold & "], " & _
                    "[" & FieldNamefldSaleHoldComment & "], " & _
                    "[" & FieldNamefldSalesShiftID & "], " & _
                    "[" & FieldNamefldSaleGrandTotalEx & "], " & _
                    "[" & FieldNamefldSalePostcode & "], " & _
                    "[" & FieldNamefldSaleComplete & "], " & _
                    "[" & FieldNamefldSaleInTender & "], " & _
                    "[" & FieldNamefldSaleTaxTotal & "]) " & _
                "VALUES (@" & FieldNamefldSaleID & ", " & _
                        "@" & FieldNamefldSaleDateTime & ", " & _
                        "@" & FieldNamefldOperatorCode & ", " & _
                        "@" & FieldNamefldCustomerID & ", " & _
                        "@" & FieldNamefldSaleMoneyReceived & ", " & _
                        "@" & FieldNamefldDiscountResonID & ", " & _
                        "@" & FieldNamefldDiscountTypeID & ", " & _
                        "@" & FieldNamefldSaleDiscount & ", " & _
                        "@" & FieldNamefldSaleInvoiceNumber & ", " & _
                        "@" & FieldNamefldSaleMarkDown & ", " & _
                        "@" & FieldNamefldSaleComputerName & ", " & _
                        "@" & FieldNamefldSaledHold & ", " & _
                        "@" & FieldNamefldSaleHoldComment & ", " & _
                        "@" & FieldNamefldSalesShiftID & ", " & _
                        "@" & FieldNamefldSaleGrandTotalEx & ", " & _
                        "@" & FieldNamefldSalePostcode & ", " & _
                        "@" & FieldNamefldSaleComplete & ", " & _
                        "@" & FieldNamefldSaleInTender & ", " & _
                        "@" & FieldNamefldSaleTaxTotal & ")"

                ' The connection is the caller's, so the statement runs in whatever session state
                ' that connection already has.
                Using cmd As New SqlCommand(sql, scConnection)
                    cmd.CommandTimeout = 5
                    ' The key is a plain Int64 and is always sent; there is no NULL path for it,
                    ' unlike the nullable fields that follow.
                    cmd.Parameters.Add("@" & FieldNamefldSaleID, SqlDbType.BigInt).Value = lngfldSaleID
                    cmd.Parameters.Add("@" & FieldNamefldSaleDateTime, SqlDbType.DateTime).Value = dtfldSaleDateTime
                    If shtfldOperatorCode Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldOperatorCode, SqlDbType.SmallInt).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldOperatorCode, SqlDbType.SmallInt).Value = shtfldOperatorCode
                    End If
                    ' As in the Function, the customer ID is not nullable and is always written.
                    cmd.Parameters.Add("@" & FieldNamefldCustomerID, SqlDbType.BigInt).Value = lngfldCustomerID
                    If decfldSaleMoneyReceived Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSaleMoneyReceived, SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSaleMoneyReceived, SqlDbType.Money).Value = decfldSaleMoneyReceived
                    End If
                    If lngfldDiscountResonID Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldDiscountResonID, SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldDiscountResonID, SqlDbType.BigInt).Value = lngfldDiscountResonID
                    End If
                    If lngfldDiscountTypeID Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldDiscountTypeID, SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldDiscountTypeID, SqlDbType.BigInt).Value = lngfldDiscountTypeID
                    End If
                    If decfldSaleDiscount Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSaleDiscount, SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSaleDiscount, SqlDbType.Money).Value = decfldSaleDiscount
                    End If
                    If strfldSaleInvoiceNumber Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSaleInvoiceNumber, SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSaleInvoiceNumber, SqlDbType.VarChar).Value = strfldSaleInvoiceNumber
                    End If
                    If decfldSaleMarkDown Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSaleMarkDown, SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSaleMarkDown, SqlDbType.Money).Value = decfldSaleMarkDown
                    End If
                    If strfldSaleComputerName Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSaleComputerName, SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSaleComputerName, SqlDbType.VarChar).Value = strfldSaleComputerName
                    End If
                    If blnfldSaledHold Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSaledHold, SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSaledHold, SqlDbType.Bit).Value = blnfldSaledHold
                    End If
                    If strfldSaleHoldComment Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSaleHoldComment, SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSaleHoldComment, SqlDbType.VarChar).Value = strfldSaleHoldComment
                    End If
                    If lngfldSalesShiftID Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSalesShiftID, SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSalesShiftID, SqlDbType.BigInt).Value = lngfldSalesShiftID
                    End If
                    If decfldSaleGrandTotalEx Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSaleGrandTotalEx, SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSaleGrandTotalEx, SqlDbType.Money).Value = decfldSaleGrandTotalEx
                    End If
                    If strfldSalePostcode Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSalePostcode, SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSalePostcode, SqlDbType.VarChar).Value = strfldSalePostcode
                    End If
                    If blnfldSaleComplete Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSaleComplete, SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSaleComplete, SqlDbType.Bit).Value = blnfldSaleComplete
                    End If
                    If strfldSaleInTender Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSaleInTender, SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSaleInTender, SqlDbType.VarChar).Value = strfldSaleInTender
                    End If
                    If decfldSaleTaxTotal Is Nothing Then
                        cmd.Parameters.Add("@" & FieldNamefldSaleTaxTotal, SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@" & FieldNamefldSaleTaxTotal, SqlDbType.Money).Value = decfldSaleTaxTotal
                    End If
                    ' No SELECT @@Identity follows here; the method ends once the insert succeeds.
                    cmd.ExecuteNonQuery()
                End Using

            Catch ex As ThreadAbortException
                ' Same rule as in the Function: the abort is logged and rethrown unwrapped, ahead
                ' of the general catch.
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Wraps the failure exactly as the Function does, keeping the original as
                ' InnerException.
                Throw New ApplicationException("clsDbSALES.Insert: Error inserting record to table ""SALES""" & ": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts the values held in a clsDrSALES row, lets the database assign the key, and then
    ''' writes that key back into the row's SaleID field. Like the first Insert, it needs the
    ''' caller's open connection and leaves it open.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrSALES)
        Using trace As New TraceObject()
            Try

                Dim sql As String
                ' The key column is left out so the database generates it; the order must still
                ' match the VALUES list exactly.
                sql = "INSERT INTO [SALES] (" & _
                    "[" & FieldNamefldSaleDateTime & "], " & _
                    "[" & FieldNamefldOperatorCode & "], " & _
                    "[" & FieldNamefldCustomerID & "], " & _
                    "[" & FieldNamefldSaleMoneyReceived & "], " & _
                    "[" & FieldNamefldDiscountResonID & "], " & _
                    "[" & FieldNamefldDiscountTypeID & "], " & _
                    "[" & FieldNamefldSaleDiscount & "], " & _
                    "[" & FieldNamefldSaleInvoiceNumber & "], " & _
                    "[" & FieldNamefldSaleMarkDown & "], " & _
                    "[" & FieldNamefldSaleComputerName & "], " & _
                    "[" & FieldNamefldSaledHold & "], " & _
                    "[" & FieldNamefldSaleHoldComment & "], " & _
                    "[" & FieldNamefldSalesShiftID & "], " & _
                    "[" & FieldNamefldSaleGrandTotalEx & "], " & _
                    "[" & FieldNamefldSalePostcode & "], " & _
                    "[" & FieldNamefldSaleComplete & "], " & _
                    "[" & FieldNamefldSaleInTender & "], " & _
                    "[" & FieldNamefldSaleTaxTotal & "]) " & _
                "VALUES (@" & FieldNamefldSaleDateTime & ", " & _
                        "@" & FieldNamefldOperatorCode & ", " & _
                        "@" & FieldNamefldCustomerID & ", " & _
                        "@" & FieldNamefldSaleMoneyReceived & ", " & _
                        "@" & FieldNamefldDiscountResonID & ", " & _
                        "@" & FieldNamefldDiscountTypeID & ", " & _
                        "@" & FieldNamefldSaleDiscount & ", " & _
                        "@" & FieldNamefldSaleInvoiceNumber & ", " & _
                        "@" & FieldNamefldSaleMarkDown & ", " & _
                        "@" & FieldNamefldSaleComputerName & ", " & _
                        "@" & FieldNamefldSaledHold & ", " & _
                        "@" & FieldNamefldSaleHoldComment & ", " & _
                        "@" & FieldNamefldSalesShiftID & ", " & _
                        "@" & FieldNamefldSaleGrandTotalEx & ", " & _
                        "@" & FieldNamefldSalePostcode & ", " & _
                        "@" & FieldNamefldSaleComplete & ", " & _
                        "@" & FieldNamefldSaleInTender & ", " & _
                        "@" & FieldNamefldSaleTaxTotal & ")"

                ' One command per insert; the timeout and parameter naming follow the same rules
                ' as in the first Insert.
                Using cmd As New SqlCommand(sql, scConnection)
                    cmd.CommandTimeout = 5
                    ' Row values are bound directly without any null check, so a missing value
                    ' must already be DBNull.Value in the row. A Nothing would leave the parameter
                    ' unsupplied and make the command fail, which is why no If/Else pairs appear
                    ' here.
                    cmd.Parameters.Add("@" & FieldNamefldSaleDateTime, SqlDbType.DateTime).Value = drRow(FieldNamefldSaleDateTime)
                    cmd.Parameters.Add("@" & FieldNamefldOperatorCode, SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    cmd.Parameters.Add("@" & FieldNamefldCustomerID, SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerID)
                    cmd.Parameters.Add("@" & FieldNamefldSaleMoneyReceived, SqlDbType.Money).Value = drRow(FieldNamefldSaleMoneyReceived)
                    cmd.Parameters.Add("@" & FieldNamefldDiscountResonID, SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountResonID)
                    cmd.Parameters.Add("@" & FieldNamefldDiscountTypeID, SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountTypeID)
                    cmd.Parameters.Add("@" & FieldNamefldSaleDiscount, SqlDbType.Money).Value = drRow(FieldNamefldSaleDiscount)
                    ' The VarChar parameters get no explicit size, so each is sized from the value
                    ' found in the row.
                    cmd.Parameters.Add("@" & FieldNamefldSaleInvoiceNumber, SqlDbType.VarChar).Value = drRow(FieldNamefldSaleInvoiceNumber)
                    cmd.Parameters.Add("@" & FieldNamefldSaleMarkDown, SqlDbType.Money).Value = drRow(FieldNamefldSaleMarkDown)
                    cmd.Parameters.Add("@" & FieldNamefldSaleComputerName, SqlDbType.VarChar).Value = drRow(FieldNamefldSaleComputerName)
                    cmd.Parameters.Add("@" & FieldNamefldSaledHold, SqlDbType.Bit).Value = drRow(FieldNamefldSaledHold)
                    cmd.Parameters.Add("@" & FieldNamefldSaleHoldComment, SqlDbType.VarChar).Value = drRow(FieldNamefldSaleHoldComment)
                    cmd.Parameters.Add("@" & FieldNamefldSalesShiftID, SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
                    cmd.Parameters.Add("@" & FieldNamefldSaleGrandTotalEx, SqlDbType.Money).Value = drRow(FieldNamefldSaleGrandTotalEx)
                    cmd.Parameters.Add("@" & FieldNamefldSalePostcode, SqlDbType.VarChar).Value = drRow(FieldNamefldSalePostcode)
                    cmd.Parameters.Add("@" & FieldNamefldSaleComplete, SqlDbType.Bit).Value = drRow(FieldNamefldSaleComplete)
                    cmd.Parameters.Add("@" & FieldNamefldSaleInTender, SqlDbType.VarChar).Value = drRow(FieldNamefldSaleInTender)
                    cmd.Parameters.Add("@" & FieldNamefldSaleTaxTotal, SqlDbType.Money).Value = drRow(FieldNamefldSaleTaxTotal)
                    ' The insert has to complete before the identity query below, because that
                    ' query reads the value this statement generated.
                    cmd.ExecuteNonQuery()
                End Using

                ' Runs on the same connection as the insert, for the session reason given in the
                ' first Insert; the row receives a key only if both statements succeed.
                Using cmd As New SqlCommand("SELECT @@Identity", scConnection)
                    cmd.CommandTimeout = 5
                    ' The scalar is stored as returned, with no conversion to Int64, so the row's
                    ' key field receives whatever object the provider produced for @@Identity,
                    ' DBNull included.
                    drRow(FieldNamefldSaleID) = cmd.ExecuteScalar
                End Using

            Catch ex As ThreadAbortException
                ' The abort is logged and rethrown unwrapped, and this catch must stay ahead of
                ' the general one.
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' The message names InsertAutoKeys, so failures from this routine can be told
                ' apart in logs from the Insert overloads.
                Throw New ApplicationException("clsDbSALES.InsertAutoKeys: Error inserting record to table ""SALES""" & ": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts a clsDrSALES row using the key already stored in its SaleID field. Unlike the other
    ''' three routines it takes no connection. It opens its own from g_strConnectionString, so the
    ''' insert is not tied to any connection the caller holds and cannot see that connection's
    ''' uncommitted work.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrSALES)
        Using trace As New TraceObject()
            Try

                Dim sql As String
                ' This is the full column list including the key; the key value comes from the row
                ' instead of being generated.
                sql = "INSERT INTO [SALES] (" & _
                    "[" & FieldNamefldSaleID & "], " & _
                    "[" & FieldNamefldSaleDateTime & "], " & _
                    "[" & FieldNamefldOperatorCode & "], " & _
                    "[" & FieldNamefldCustomerID & "], " & _
                    "[" & FieldNamefldSaleMoneyReceived & "], " & _
                    "[" & FieldNamefldDiscountResonID & "], " & _
                    "[" & FieldNamefldDiscountTypeID & "], " & _
                    "[" & FieldNamefldSaleDiscount & "], " & _
                    "[" & FieldNamefldSaleInvoiceNumber & "], " & _
                    "[" & FieldNamefldSaleMarkDown & "], " & _
                    "[" & FieldNamefldSaleComputerName & "], " & _
                    "[" & FieldNamefldSaledHold & "], " & _
                    "[" & FieldNamefldSaleHoldComment & "], " & _
                    "[" & FieldNamefldSalesShiftID & "], " & _
                    "[" & FieldNamefldSaleGrandTotalEx & "], " & _
                    "[" & FieldNamefldSalePostcode & "], " & _
                    "[" & FieldNamefldSaleComplete & "], " & _
                    "[" & FieldNamefldSaleInTender & "], " & _
                    "[" & FieldNamefldSaleTaxTotal & "]) " & _
                "VALUES (@" & FieldNamefldSaleID & ", " & _
                        "@" & FieldNamefldSaleDateTime & ", " & _
                        "@" & FieldNamefldOperatorCode & ", " & _
                        "@" & FieldNamefldCustomerID & ", " & _
                        "@" & FieldNamefldSaleMoneyReceived & ", " & _
                        "@" & FieldNamefldDiscountResonID & ", " & _
                        "@" & FieldNamefldDiscountTypeID & ", " & _
                        "@" & FieldNamefldSaleDiscount & ", " & _
                        "@" & FieldNamefldSaleInvoiceNumber & ", " & _
                        "@" & FieldNamefldSaleMarkDown & ", " & _
                        "@" & FieldNamefldSaleComputerName & ", " & _
                        "@" & FieldNamefldSaledHold & ", " & _
                        "@" & FieldNamefldSaleHoldComment & ", " & _
                        "@" & FieldNamefldSalesShiftID & ", " & _
                        "@" & FieldNamefldSaleGrandTotalEx & ", " & _
                        "@" & FieldNamefldSalePostcode & ", " & _
                        "@" & FieldNamefldSaleComplete & ", " & _
                        "@" & FieldNamefldSaleInTender & ", " & _
                        "@" & FieldNamefldSaleTaxTotal & ")"

                ' The connection lives only for this one statement. Using disposes it even when
                ' the command throws, in which case the Close call below is skipped.
                Using db As New SqlConnection(g_strConnectionString)
                    ' Opening can fail, for example when the server is unreachable or the
                    ' connection string is invalid; that failure is caught and wrapped with the
                    ' same message as an insert error.
                    db.Open()
                    ' The command is bound to the connection opened here, never to one supplied by
                    ' a caller.
                    Using cmd As New SqlCommand(sql, db)
                        cmd.CommandTimeout = 5
                        ' The key is read from the row and sent unchanged; the row must hold a
                        ' value that fits BigInt, or the conversion fails when the command
                        ' executes.
                        cmd.Parameters.Add("@" & FieldNamefldSaleID, SqlDbType.BigInt).Value = drRow(FieldNamefldSaleID)
                        ' As in InsertAutoKeys, each value goes to its parameter as stored in the
                        ' row, so nulls must already be DBNull.Value.
                        cmd.Parameters.Add("@" & FieldNamefldSaleDateTime, SqlDbType.DateTime).Value = drRow(FieldNamefldSaleDateTime)
                        cmd.Parameters.Add("@" & FieldNamefldOperatorCode, SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                        cmd.Parameters.Add("@" & FieldNamefldCustomerID, SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerID)
                        cmd.Parameters.Add("@" & FieldNamefldSaleMoneyReceived, SqlDbType.Money).Value = drRow(FieldNamefldSaleMoneyReceived)
                        cmd.Parameters.Add("@" & FieldNamefldDiscountResonID, SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountResonID)
                        cmd.Parameters.Add("@" & FieldNamefldDiscountTypeID, SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountTypeID)
                        cmd.Parameters.Add("@" & FieldNamefldSaleDiscount, SqlDbType.Money).Value = drRow(FieldNamefldSaleDiscount)
                        cmd.Parameters.Add("@" & FieldNamefldSaleInvoiceNumber, SqlDbType.VarChar).Value = drRow(FieldNamefldSaleInvoiceNumber)
                        cmd.Parameters.Add("@" & FieldNamefldSaleMarkDown, SqlDbType.Money).Value = drRow(FieldNamefldSaleMarkDown)
                        cmd.Parameters.Add("@" & FieldNamefldSaleComputerName, SqlDbType.VarChar).Value = drRow(FieldNamefldSaleComputerName)
                        cmd.Parameters.Add("@" & FieldNamefldSaledHold, SqlDbType.Bit).Value = drRow(FieldNamefldSaledHold)
                        cmd.Parameters.Add("@" & FieldNamefldSaleHoldComment, SqlDbType.VarChar).Value = drRow(FieldNamefldSaleHoldComment)
                        cmd.Parameters.Add("@" & FieldNamefldSalesShiftID, SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
                        cmd.Parameters.Add("@" & FieldNamefldSaleGrandTotalEx, SqlDbType.Money).Value = drRow(FieldNamefldSaleGrandTotalEx)
                        cmd.Parameters.Add("@" & FieldNamefldSalePostcode, SqlDbType.VarChar).Value = drRow(FieldNamefldSalePostcode)
                        cmd.Parameters.Add("@" & FieldNamefldSaleComplete, SqlDbType.Bit).Value = drRow(FieldNamefldSaleComplete)
                        cmd.Parameters.Add("@" & FieldNamefldSaleInTender, SqlDbType.VarChar).Value = drRow(FieldNamefldSaleInTender)
                        cmd.Parameters.Add("@" & FieldNamefldSaleTaxTotal, SqlDbType.Money).Value = drRow(FieldNamefldSaleTaxTotal)
                        ' Only one statement runs on this connection, so nothing here reads the
                        ' key back; the row already has it.
                        cmd.ExecuteNonQuery()
                    End Using
                    ' Reached only when the insert succeeded; on an exception the Using block
                    ' closes the connection through Dispose instead.
                    db.Close()
                End Using

            Catch ex As ThreadAbortException
                ' The abort is logged and rethrown unwrapped, ahead of the general catch, as in
                ' the other routines.
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' The failure is wrapped with the table name and the original kept as
                ' InnerException; the text names Insert rather than InsertManualKeys, so the stack
                ' trace is what identifies this routine.
                Throw New ApplicationException("clsDbSALES.Insert: Error inserting record to table ""SALES""" & ": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
