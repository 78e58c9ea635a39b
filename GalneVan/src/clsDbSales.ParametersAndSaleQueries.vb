' Provides the Sales table's SqlParameter builders, in-memory filters that turn those parameters
' into DataTable filter expressions, and several direct queries against the Sales table. The
' builders name each parameter after its column with a leading @ and set an explicit SqlDbType.
' The two Lookup methods strip that @ to get the column name, so the same parameters can filter an
' already loaded clsDtSales instead of the server. The query methods each open their own
' connection, run one statement, and wrap any failure except thread abort in an
' ApplicationException after tracing it.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSales

    ''' <summary>
    ''' Returns the first row of dtTable matching every parameter as column = value, or Nothing when
    ''' no row matches. With no parameters the filter string is empty, Select returns every row, and
    ''' the first row is returned.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(dtTable As clsDtSales, ParamArray aspParams() As SqlParameter) As clsDrSales
        Using tr As New TraceObject

            ' Holds one "column = literal" clause per parameter; the clauses are joined with AND,
            ' so all of them must hold.
            Dim asCriteria As New List(Of String)

            Try
                For Each sp As SqlParameter In aspParams
                    ' The column name is taken as everything after the first character, so a name
                    ' without @ would lose a real letter; it is rejected before that can happen.
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If

                    ' Strings are tested before IsNumeric so a numeric-looking string such as
                    ' "0123" stays a quoted string literal. Single quotes are doubled: O'Brien
                    ' becomes fldX = 'O''Brien'.
                    If TypeOf sp.Value Is String Then
                        asCriteria.Add(sp.ParameterName.Substring(1) & " = '" & CType(sp.Value, String).Replace("'", "''") & "'")
                    ElseIf TypeOf sp.Value Is Boolean Then
                        '--- the string comparison when Access casts a boolean to string is "True" or "False"
                        asCriteria.Add(sp.ParameterName.Substring(1) & " = " & CBool(sp.Value))
                    ElseIf TypeOf sp.Value Is DateTime Then
                        ' The invariant culture writes the value month first inside #
                        ' delimiters, which the DataColumn expression parser reads as a date
                        ' literal. The literal keeps fractional seconds, so a stored value with
                        ' them compares equal.
                        asCriteria.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, sp.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", sp.Value))
                    ElseIf IsNumeric(sp.Value) Then
                        ' Formatting with the invariant culture keeps a dot as the decimal
                        ' separator whatever the machine's culture, so 12.5 becomes fldX = 12.5
                        ' and not 12,5.
                        asCriteria.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, sp.ParameterName.Substring(1) & " = {0}", sp.Value))
                    ElseIf TypeOf sp.Value Is Guid Then
                        ' A Guid is written as its hyphenated text inside quotes.
                        asCriteria.Add(sp.ParameterName.Substring(1) & " = '" & sp.Value.ToString & "'")
                    Else
                        ' Anything not matched above ends here, including DBNull from a nullable
                        ' builder given no value, so such a parameter cannot be used to filter. A
                        ' value of Nothing makes GetType throw instead, and that is wrapped by the
                        ' general catch below.
                        Throw New ApplicationException("Cannot select by data type '" & sp.Value.GetType.ToString & "' on field [" & sp.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' Every clause uses =, so a value from a Like builder is matched literally, % and
                ' brackets included, and is not used as a pattern.
                Dim adrRows As clsDrSales() = dtTable.Select(String.Join(" AND ", asCriteria.ToArray))

                ' When several rows match, only the first in Select's order is returned, so
                ' callers should pass parameters that identify a single row.
                If adrRows Is Nothing OrElse adrRows.Length = 0 Then
                    Return Nothing
                Else
                    Return adrRows(0)
                End If
            Catch ex As Threading.ThreadAbortException
                ' A thread abort is rethrown unchanged, without the tracing and wrapping applied
                ' to other errors.
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                ' The original exception is kept as the inner exception and its message is
                ' appended, so the cause survives the wrap.
                Throw New ApplicationException("clsDbSales.LookupDataRowFromTable: Error filtering data in table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds its filter the same way as LookupDataRowFromTable but returns every matching row,
    ''' copied into a new clsDtSales. The result is empty when nothing matches, so callers test
    ''' Rows.Count rather than Nothing.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(dtTable As clsDtSales, ParamArray aspParams() As SqlParameter) As clsDtSales
        Using tr As New TraceObject

            Dim asCriteria As New List(Of String)

            Try

                ' The result table is separate from dtTable; the caller can change it without
                ' touching the source rows.
                Dim dtResult As New clsDtSales

                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If

                    If TypeOf sp.Value Is String Then
                        asCriteria.Add(sp.ParameterName.Substring(1) & " = '" & CType(sp.Value, String).Replace("'", "''") & "'")
                    ElseIf TypeOf sp.Value Is Boolean Then
                        '--- the string comparison when Access casts a boolean to string is "True" or "False"
                        asCriteria.Add(sp.ParameterName.Substring(1) & " = " & CBool(sp.Value))
                    ElseIf TypeOf sp.Value Is DateTime Then
                        ' Uses the same month-first invariant date literal as
                        ' LookupDataRowFromTable, so both methods match the same rows for the same
                        ' DateTime.
                        asCriteria.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, sp.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", sp.Value))
                    ElseIf IsNumeric(sp.Value) Then
                        asCriteria.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, sp.ParameterName.Substring(1) & " = {0}", sp.Value))
                    ElseIf TypeOf sp.Value Is Guid Then
                        asCriteria.Add(sp.ParameterName.Substring(1) & " = '" & sp.Value.ToString & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & sp.Value.GetType.ToString & "' on field [" & sp.ParameterName.Substring(1) & "]")
                    End If
                Next

                Dim adrRows As clsDrSales() = dtTable.Select(String.Join(" AND ", asCriteria.ToArray))

                If adrRows IsNot Nothing Then
                    For Each drRow As clsDrSales In adrRows
                        ' ImportRow copies the row's values and row state into dtResult and leaves
                        ' the source row in dtTable.
                        dtResult.ImportRow(drRow)
                    Next
                End If
                Return dtResult
            Catch ex As Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbSales.LookupDataTableFromTable: Error filtering data in table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builders for non-nullable columns always set a value. The nullable ones below map a missing
    ''' value to DBNull.Value, which is how ADO.NET sends SQL NULL.
    ''' </summary>
    Friend Shared Function ParamfldSaleID(lngfldSaleID As Long) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldSaleID", .SqlDbType = SqlDbType.BigInt, .Value = lngfldSaleID}
    End Function
    Friend Shared Function ParamfldSaleDateTime(dtfldSaleDateTime As Date) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldSaleDateTime", .SqlDbType = SqlDbType.DateTime, .Value = dtfldSaleDateTime}
    End Function
    ''' <summary>
    ''' Setting Value from a Short? that has a value stores the plain Short, since boxing a nullable
    ''' boxes its underlying value.
    ''' </summary>
    Friend Shared Function ParamfldOperatorCode(shtfldOperatorCode As Short?) As SqlParameter
        Dim Result As New SqlParameter
        Result.ParameterName = "@fldOperatorCode"
        Result.SqlDbType = SqlDbType.SmallInt
        If shtfldOperatorCode.HasValue = False Then
            Result.Value = DBNull.Value
        Else
            Result.Value = shtfldOperatorCode
        End If
        Return Result
    End Function
    Friend Shared Function ParamfldCustomerID(lngfldCustomerID As Long) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldCustomerID", .SqlDbType = SqlDbType.BigInt, .Value = lngfldCustomerID}
    End Function
    Friend Shared Function ParamfldSaleMoneyReceived(decfldSaleMoneyReceived As Decimal) As SqlParameter
        ' SqlDbType.Money holds four decimal places, so a Decimal with more places is rounded when
        ' sent.
        Return New SqlParameter With {.ParameterName = "@fldSaleMoneyReceived", .SqlDbType = SqlDbType.Money, .Value = decfldSaleMoneyReceived}
    End Function
    Friend Shared Function ParamfldDiscountResonID(lngfldDiscountResonID As Long?) As SqlParameter
        Dim Result As New SqlParameter
        Result.ParameterName = "@fldDiscountResonID"
        Result.SqlDbType = SqlDbType.BigInt
        If lngfldDiscountResonID.HasValue = False Then
            Result.Value = DBNull.Value
        Else
            Result.Value = lngfldDiscountResonID
        End If
        Return Result
    End Function
    Friend Shared Function ParamfldDiscountTypeID(lngfldDiscountTypeID As Long?) As SqlParameter
        Dim Result As New SqlParameter
        Result.ParameterName = "@fldDiscountTypeID"
        Result.SqlDbType = SqlDbType.BigInt
        If lngfldDiscountTypeID.HasValue = False Then
            Result.Value = DBNull.Value
        Else
            Result.Value = lngfldDiscountTypeID
        End If
        Return Result
    End Function
    Friend Shared Function ParamfldSaleDiscount(decfldSaleDiscount As Decimal?) As SqlParameter
        Dim Result As New SqlParameter
        Result.ParameterName = "@fldSaleDiscount"
        Result.SqlDbType = SqlDbType.Money
        If decfldSaleDiscount.HasValue = False Then
            Result.Value = DBNull.Value
        Else
            Result.Value = decfldSaleDiscount
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Only Nothing becomes NULL; an empty string is sent as an empty string.
    ''' </summary>
    Friend Shared Function ParamfldSaleInvoiceNumber(strfldSaleInvoiceNumber As String) As SqlParameter
        Dim Result As New SqlParameter
        Result.ParameterName = "@fldSaleInvoiceNumber"
        Result.SqlDbType = SqlDbType.VarChar
        If strfldSaleInvoiceNumber Is Nothing Then
            Result.Value = DBNull.Value
        Else
            Result.Value = strfldSaleInvoiceNumber
        End If
        Return Result
    End Function
    Friend Shared Function LikeParamfldSaleInvoiceNumber(strfldSaleInvoiceNumber As String) As SqlParameter
        ' The value is wrapped in % for a contains match, and a literal % is escaped as [%] for
        ' SQL Server LIKE: "10%" becomes "%10[%]%", and _ and [ likewise. The argument must not
        ' be Nothing, unlike ParamfldSaleInvoiceNumber, which sends
        ' DBNull. This builder shares its parameter name with the equality builder, so only one of
        ' the two can be used in a single command.
        Return New SqlParameter With {.ParameterName = "@fldSaleInvoiceNumber", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldSaleInvoiceNumber.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function
    Friend Shared Function ParamfldSaleMarkDown(decfldSaleMarkDown As Decimal?) As SqlParameter
        Dim Result As New SqlParameter
        Result.ParameterName = "@fldSaleMarkDown"
        Result.SqlDbType = SqlDbType.Money
        If decfldSaleMarkDown.HasValue = False Then
            Result.Value = DBNull.Value
        Else
            Result.Value = decfldSaleMarkDown
        End If
        Return Result
    End Function
    Friend Shared Function ParamfldSaleComputerName(strfldSaleComputerName As String) As SqlParameter
        Dim Result As New SqlParameter
        Result.ParameterName = "@fldSaleComputerName"
        Result.SqlDbType = SqlDbType.VarChar
        If strfldSaleComputerName Is Nothing Then
            Result.Value = DBNull.Value
        Else
            Result.Value = strfldSaleComputerName
        End If
        Return Result
    End Function
    Friend Shared Function LikeParamfldSaleComputerName(strfldSaleComputerName As String) As SqlParameter
        ' Builds a contains pattern with LIKE escaping, the same way as
        ' LikeParamfldSaleInvoiceNumber. The argument must not be Nothing, and the parameter name
        ' is shared with ParamfldSaleComputerName.
        Return New SqlParameter With {.ParameterName = "@fldSaleComputerName", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldSaleComputerName.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function
    Friend Shared Function ParamfldSalesShiftID(lngfldSalesShiftID As Long?) As SqlParameter
        Dim Result As New SqlParameter
        Result.ParameterName = "@fldSalesShiftID"
        Result.SqlDbType = SqlDbType.BigInt
        If lngfldSalesShiftID.HasValue = False Then
            Result.Value = DBNull.Value
        Else
            Result.Value = lngfldSalesShiftID
        End If
        Return Result
    End Function
    Friend Shared Function ParamfldSaleGrandTotalEx(decfldSaleGrandTotalEx As Decimal?) As SqlParameter
        Dim Result As New SqlParameter
        Result.ParameterName = "@fldSaleGrandTotalEx"
        Result.SqlDbType = SqlDbType.Money
        If decfldSaleGrandTotalEx.HasValue = False Then
            Result.Value = DBNull.Value
        Else
            Result.Value = decfldSaleGrandTotalEx
        End If
        Return Result
    End Function
    Friend Shared Function ParamfldSaleHoldComment(strfldSaleHoldComment As String) As SqlParameter
        Dim Result As New SqlParameter
        Result.ParameterName = "@fldSaleHoldComment"
        Result.SqlDbType = SqlDbType.VarChar
        If strfldSaleHoldComment Is Nothing Then
            Result.Value = DBNull.Value
        Else
            Result.Value = strfldSaleHoldComment
        End If
        Return Result
    End Function
    Friend Shared Function LikeParamfldSaleHoldComment(strfldSaleHoldComment As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldSaleHoldComment", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldSaleHoldComment.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function
    Friend Shared Function ParamfldSaledHold(blnfldSaledHold As Boolean?) As SqlParameter
        Dim Result As New SqlParameter
        Result.ParameterName = "@fldSaledHold"
        Result.SqlDbType = SqlDbType.Bit
        If blnfldSaledHold.HasValue = False Then
            Result.Value = DBNull.Value
        Else
            Result.Value = blnfldSaledHold
        End If
        Return Result
    End Function
    Friend Shared Function ParamfldSalePostcode(strfldSalePostcode As String) As SqlParameter
        Dim Result As New SqlParameter
        Result.ParameterName = "@fldSalePostcode"
        Result.SqlDbType = SqlDbType.VarChar
        If strfldSalePostcode Is Nothing Then
            Result.Value = DBNull.Value
        Else
            Result.Value = strfldSalePostcode
        End If
        Return Result
    End Function
    Friend Shared Function LikeParamfldSalePostcode(strfldSalePostcode As String) As SqlParameter
        ' Escapes [ first so the brackets added for % and _ are not escaped again: "A_1" becomes
        ' "%A[_]1%".
        Return New SqlParameter With {.ParameterName = "@fldSalePostcode", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldSalePostcode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function
    Friend Shared Function ParamfldSaleComplete(blnfldSaleComplete As Boolean?) As SqlParameter
        Dim Result As New SqlParameter
        Result.ParameterName = "@fldSaleComplete"
        Result.SqlDbType = SqlDbType.Bit
        If blnfldSaleComplete.HasValue = False Then
            Result.Value = DBNull.Value
        Else
            Result.Value = blnfldSaleComplete
        End If
        Return Result
    End Function
    Friend Shared Function ParamfldSaleInTender(strfldSaleInTender As String) As SqlParameter
        Dim Result As New SqlParameter
        Result.ParameterName = "@fldSaleInTender"
        Result.SqlDbType = SqlDbType.VarChar
        If strfldSaleInTender Is Nothing Then
            Result.Value = DBNull.Value
        Else
            Result.Value = strfldSaleInTender
        End If
        Return Result
    End Function
    Friend Shared Function LikeParamfldSaleInTender(strfldSaleInTender As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldSaleInTender", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldSaleInTender.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function
    Friend Shared Function ParamfldSaleTaxTotal(decfldSaleTaxTotal As Decimal?) As SqlParameter
        Dim Result As New SqlParameter
        Result.ParameterName = "@fldSaleTaxTotal"
        Result.SqlDbType = SqlDbType.Money
        If decfldSaleTaxTotal.HasValue = False Then
            Result.Value = DBNull.Value
        Else
            Result.Value = decfldSaleTaxTotal
        End If
        Return Result
    End Function

    Friend Shared Function ParamfldSaleExported(blnfldSaleExported As Boolean?) As SqlParameter
        Dim Result As New SqlParameter
        Result.ParameterName = "@fldSaleExported"
        Result.SqlDbType = SqlDbType.Bit
        If blnfldSaleExported.HasValue = False Then
            Result.Value = DBNull.Value
        Else
            Result.Value = blnfldSaleExported
        End If
        Return Result
    End Function


    Friend Shared Function ParamSaleNotes(strSaleNotes As String) As SqlParameter
        Dim Result As New SqlParameter
        Result.ParameterName = "@SaleNotes"
        Result.SqlDbType = SqlDbType.VarChar
        If strSaleNotes Is Nothing Then
            Result.Value = DBNull.Value
        Else
            Result.Value = strSaleNotes
        End If
        Return Result
    End Function
    Friend Shared Function LikeParamSaleNotes(strSaleNotes As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@SaleNotes", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strSaleNotes.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ''' <summary>
    ''' DateTime2 keeps 100-nanosecond precision, whereas the DateTime type used by
    ''' ParamfldSaleDateTime rounds to steps of about 3 ms, so this column keeps a Date's full
    ''' precision.
    ''' </summary>
    Friend Shared Function ParamSaleInTenderTimestampUtc(dtSaleInTenderTimestampUtc As Date?) As SqlParameter
        Dim Result As New SqlParameter
        Result.ParameterName = "@SaleInTenderTimestampUtc"
        Result.SqlDbType = SqlDbType.DateTime2
        If dtSaleInTenderTimestampUtc.HasValue = False Then
            Result.Value = DBNull.Value
        Else
            Result.Value = dtSaleInTenderTimestampUtc
        End If
        Return Result
    End Function


    ''' <summary>
    ''' UniqueIdentifier parameters take the Guid directly; a missing value is sent as NULL.
    ''' </summary>
    Friend Shared Function ParamTableID(guidTableID As Guid?) As SqlParameter
        Dim Result As New SqlParameter
        Result.ParameterName = "@TableID"
        Result.SqlDbType = SqlDbType.UniqueIdentifier
        If guidTableID.HasValue = False Then
            Result.Value = DBNull.Value
        Else
            Result.Value = guidTableID
        End If
        Return Result
    End Function

    Friend Shared Function ParamLoyaltyCardID(guidLoyaltyCardID As Guid?) As SqlParameter
        Dim Result As New SqlParameter
        Result.ParameterName = "@LoyaltyCardID"
        Result.SqlDbType = SqlDbType.UniqueIdentifier
        If guidLoyaltyCardID.HasValue = False Then
            Result.Value = DBNull.Value
        Else
            Result.Value = guidLoyaltyCardID
        End If
        Return Result
    End Function

    ''' <summary>
    ''' NVarChar carries Unicode text, unlike the VarChar string builders above, so characters
    ''' outside the server code page are kept.
    ''' </summary>
    Friend Shared Function ParamLastExportError(strLastExportError As String) As SqlParameter
        Dim Result As New SqlParameter
        Result.ParameterName = "@LastExportError"
        Result.SqlDbType = SqlDbType.NVarChar
        If strLastExportError Is Nothing Then
            Result.Value = DBNull.Value
        Else
            Result.Value = strLastExportError
        End If
        Return Result
    End Function
    Friend Shared Function LikeParamLastExportError(strLastExportError As String) As SqlParameter
        ' Same escaping and contains wrapping as the other Like builders, typed NVarChar to match
        ' ParamLastExportError.
        Return New SqlParameter With {.ParameterName = "@LastExportError", .SqlDbType = SqlDbType.NVarChar, .Value = "%" & strLastExportError.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ''' <summary>
    ''' Int, not BigInt, so the value must fit in 32 bits; the Integer? argument already ensures
    ''' that.
    ''' </summary>
    Friend Shared Function ParamSmsOrderID(intSmsOrderID As Integer?) As SqlParameter
        Dim Result As New SqlParameter
        Result.ParameterName = "@SmsOrderID"
        Result.SqlDbType = SqlDbType.Int
        If intSmsOrderID.HasValue = False Then
            Result.Value = DBNull.Value
        Else
            Result.Value = intSmsOrderID
        End If
        Return Result
    End Function


    ''' <summary>
    ''' Returns the IDs of sales on the given shift that are neither held nor complete, in the order
    ''' the server returns them, since the query has no ORDER BY. The result is empty when none
    ''' match.
    ''' </summary>
    Friend Shared Function GetIncompleteSalesForShift(lngShiftID As Long) As List(Of Long)
        Using tr As New TraceObject

            Dim i As New List(Of Long)
            Try


                ' Held sales are left out even when incomplete, so a sale on hold is not reported
                ' as open work for the shift.
                Dim strSQL As String = "SELECT [fldSaleID]
FROM [Sales]
WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldSaledHold] = 0 AND [fldSaleComplete] = 0"
                Using conn As New SqlConnection(g_strConnectionString)
                    conn.Open()
                    Using cmd As New SqlCommand(strSQL, conn)
                        ' AddWithValue infers BigInt from the Long argument, matching
                        ' ParamfldSalesShiftID.
                        cmd.Parameters.AddWithValue("@fldSalesShiftID", lngShiftID)
                        Using dr As SqlDataReader = cmd.ExecuteReader
                            Try
                                While dr.Read
                                    ' CLng converts the fldSaleID value; a NULL in that column
                                    ' would throw here and be wrapped below.
                                    i.Add(CLng(dr(0)))
                                End While
                            Finally
                                ' The reader is closed in Finally so the connection is free before
                                ' conn.Close, even when a conversion above throws.
                                dr.Close()
                            End Try
                        End Using
                    End Using
                    conn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tr.Exception(ex)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetIncompleteSalesForShift: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try

            ' The list is returned only after the connection block ends; an exception never
            ' reaches here because both catches rethrow.
            Return i
        End Using
    End Function

    ''' <summary>
    ''' Returns the IDs of incomplete, non-held sales for one operator across every shift that is
    ''' still open, so sales from closed shifts are left out even when incomplete.
    ''' </summary>
    Friend Shared Function GetIncompleteSalesForOperator(shtOperatorCode As Short) As List(Of Long)
        Using tr As New TraceObject

            Dim i As New List(Of Long)
            Try


                ' The inner join also drops any sale whose fldSalesShiftID is NULL or has no
                ' SalesShift row.
                Dim strSQL = "SELECT s.[fldSaleID]
FROM [Sales] s
INNER JOIN [SalesShift] ss ON s.[fldSalesShiftID] = ss.[fldSalesShiftID]
WHERE ss.[fldSalesShiftClosed] = 0
AND s.[fldSaledHold] = 0
AND s.[fldSaleComplete] = 0
AND s.[fldOperatorCode] = @OperatorCode"

                Using conn As New SqlConnection(g_strConnectionString)
                    conn.Open()
                    Using cmd As New SqlCommand(strSQL, conn)
                        ' The parameter is typed SmallInt explicitly, matching the Short argument
                        ' and ParamfldOperatorCode.
                        cmd.Parameters.Add("@OperatorCode", SqlDbType.SmallInt).Value = shtOperatorCode
                        Using dr As SqlDataReader = cmd.ExecuteReader
                            Try
                                While dr.Read
                                    i.Add(CLng(dr(0)))
                                End While
                            Finally
                                dr.Close()
                            End Try
                        End Using
                    End Using
                    conn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tr.Exception(ex)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetIncompleteSalesForShift: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try

            Return i
        End Using
    End Function

    ''' <summary>
    ''' Returns the completed sales whose fldSaleDateTime falls on the calendar day of dDate, newest
    ''' first, as an untyped DataTable named "Sales". Only the listed columns are selected; columns
    ''' such as SaleNotes or TableID are not included.
    ''' </summary>
    Friend Shared Function GetSalesForDay(dDate As Date) As DataTable
        Using tr As New TraceObject

            Try


                Dim strSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldCustomerID], [fldSaleMoneyReceived], [fldSaleDiscount], [fldDiscountTypeID], [fldDiscountResonID], [fldSaleMarkDown], [fldSaleInvoiceNumber], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSaleGrandTotalEx], [fldSalesShiftID], [fldOperatorCode], [fldSalePostcode], [fldSaleComplete], [fldSaleTaxTotal] FROM [Sales] WHERE [fldSaleComplete] = 1 AND [fldSaleDateTime] >= @Date AND [fldSaleDateTime] < @Date2 ORDER BY [fldSaleDateTime] DESC"
                Using conn As New SqlConnection(g_strConnectionString)
                    conn.Open()
                    Using cmd As New SqlCommand(strSQL, conn)
                        ' Date drops the time part, so a call at 15:30 gives @Date as that day's
                        ' 00:00 and @Date2 as the next day's 00:00.
                        cmd.Parameters.AddWithValue("@Date", dDate.Date)
                        ' The range is half-open: a sale at 23:59:59 is included, and one at
                        ' exactly the next midnight belongs to the following day.
                        cmd.Parameters.AddWithValue("@Date2", dDate.Date.AddDays(1))
                        Using da As New SqlDataAdapter(cmd)
                            Dim dt As New DataTable("Sales")
                            ' Fill opens nothing new here, because the connection is already open,
                            ' and leaves it open for the Using blocks to dispose.
                            da.Fill(dt)
                            Return dt
                        End Using
                    End Using
                    conn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tr.Exception(ex)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetIncompleteSalesForShift: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Returns fldSaleGrandTotalEx for one sale. When no row matches or the column is NULL, no
    ''' Return runs and the function yields the Decimal default, 0, so a missing sale and a zero
    ''' total look the same to the caller.
    ''' </summary>
    Friend Shared Function GetSaleTotal(lngSaleID As Long) As Decimal
        Using tr As New TraceObject
            Try


                Dim strSQL As String = "SELECT [fldSaleGrandTotalEx] FROM [Sales] WHERE [fldSaleID] = @fldSaleID"

                Using conn As New SqlConnection(g_strConnectionString)
                    conn.Open()
                    Using cmd As New SqlCommand(strSQL, conn)
                        cmd.Parameters.AddWithValue("@fldSaleID", lngSaleID)
                        ' ExecuteScalar gives Nothing when the query returns no row and
                        ' DBNull.Value when the row exists but the column is NULL; both are tested
                        ' before converting.
                        Dim val = cmd.ExecuteScalar()
                        If val IsNot Nothing AndAlso Not TypeOf val Is DBNull Then
                            ' CDec converts the Money value read back from the server; returning
                            ' here disposes the command and connection through the Using blocks.
                            Return CDec(val)
                        End If
                    End Using
                    conn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tr.Exception(ex)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetSaleTotal: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Function

End Class
