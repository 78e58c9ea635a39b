' Runs data access for the SALES table in three ways. Delete runs against the caller's open
' connection and transaction. The two Lookup functions filter a clsDtSALES already in memory. The
' Get functions open their own connection from g_strConnectionString and return a DataTable or a
' single total. Delete and the Lookup functions take SqlParameter objects whose names are "@" plus
' a column name and turn each name back into a column condition, so the Param and LikeParam
' factories below are the intended way to build those arguments. The nested clsDtSALES is the
' typed table that the lookups read and return.
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSALES

#Region "Methods"

    ''' <summary>
    ''' Deletes the records from the SALES table that match all of the given parameters.
    ''' </summary>
    Friend Shared Sub Delete(scConnection As SqlConnection, stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        ' The TraceObject lives for the whole call and is disposed when the Using block ends,
        ' including when an exception escapes; each catch below hands the exception to
        ' PT.Exception before rethrowing.
        Using PT As New modPerformance.TraceObject
            Try
                Dim strWhereParts As New List(Of String)
                Dim strSQL As String

                strSQL = "DELETE FROM [SALES]"
                ' Each parameter becomes one equality condition, and all of them are ANDed, so a
                ' row must match every parameter to be deleted.
                For Each spWhere As SqlParameter In aspParams
                    ' The column name is taken from the parameter name, so a name without '@'
                    ' could not double as both the column and the placeholder. It is rejected
                    ' before any SQL runs, and the outer catch wraps this message.
                    If Not spWhere.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spWhere.ParameterName)
                    End If
                    ' Trim removes '@' from both ends, so ParamfldSaleID(42) gives "[fldSaleID] =
                    ' @fldSaleID". Adding ParamfldSaleComplete(True) gives "DELETE FROM [SALES]
                    ' WHERE [fldSaleID] = @fldSaleID AND [fldSaleComplete] = @fldSaleComplete".
                    strWhereParts.Add("[" & spWhere.ParameterName.Trim("@"c) & "] = " & spWhere.ParameterName)
                Next
                ' With no parameters, no WHERE clause is added and the statement deletes every row
                ' in SALES.
                If strWhereParts.Count > 0 Then
                    strSQL &= " WHERE " & Join(strWhereParts.ToArray, " AND ")
                End If

                ' The command uses the caller's connection and transaction, so the connection must
                ' already be open, and the delete commits or rolls back with that transaction;
                ' stTransaction may be Nothing when no transaction is pending.
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Allows five seconds for the delete; a longer run raises a SqlException,
                    ' which the general catch wraps.
                    scmCommand.CommandTimeout = 5
                    ' The same parameter objects that produced the WHERE text are attached, so
                    ' every "@name" placeholder has a matching value.
                    scmCommand.Parameters.AddRange(aspParams)
                    scmCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' Traced, then rethrown unchanged so callers see the thread abort itself rather
                ' than an ApplicationException.
                PT.Exception(ex)
                Throw
            Catch ex As Exception
                PT.Exception(ex)
                ' Every other failure, including the missing-'@' check above, is wrapped with the
                ' method name and table, and the original is kept as InnerException.
                Throw New ApplicationException("clsDbSALES.Delete: Error deleting data from table ""SALES"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Looks for a record that matches the given condition in the specified DataTable.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(dtTable As clsDtSALES, ParamArray aspParams() As SqlParameter) As clsDrSALES
        Using PT As New modPerformance.TraceObject
            Dim strSelectParts As New List(Of String)

            Try
                ' Builds a DataTable.Select filter expression rather than SQL. The column is the
                ' parameter name minus its first character, and the value is written as a literal
                ' because Select cannot bind parameters.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Strings are quoted with each single quote doubled, so a value of O'Brien
                    ' becomes fldSaleHoldComment = 'O''Brien'.
                    If TypeOf spParam.Value Is String Then
                        strSelectParts.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")

                    ElseIf TypeOf spParam.Value Is Boolean Then
                        ' Concatenating the Boolean gives "True" or "False", which the filter
                        ' expression reads as a Boolean literal. This branch comes before the
                        ' IsNumeric test so Booleans keep this form.
                        strSelectParts.Add(spParam.ParameterName.Substring(1) & " = " & CBool(spParam.Value))

                    ElseIf TypeOf spParam.Value Is DateTime Then
                        ' Dates go between # signs in a fixed month/day/year, 24-hour, millisecond
                        ' form under the invariant culture, so the filter text does not depend on
                        ' the machine's regional settings.
                        strSelectParts.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fff}#", spParam.Value))

                    ElseIf IsNumeric(spParam.Value) Then
                        ' The invariant number format keeps "." as the decimal point, so a
                        ' discount of 12.5 becomes "fldSaleDiscount = 12.5" even where the local
                        ' culture uses a comma.
                        strSelectParts.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))

                    ElseIf TypeOf spParam.Value Is Guid Then
                        ' A Guid is written as its quoted string form.
                        strSelectParts.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")

                    Else
                        ' A nullable helper called with no value sets Value to DBNull, and DBNull
                        ' matches none of the branches above, so it ends here and no filter is
                        ' built. A Value of Nothing fails at GetType instead, and the general
                        ' catch wraps that failure too.
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                Dim dr() As clsDrSALES

                ' The conditions are joined with AND. With no parameters the filter is an empty
                ' string, and Select then returns every row of dtTable.
                dr = CType(dtTable.Select(String.Join(" AND ", strSelectParts.ToArray)), clsDrSALES())
                ' No match returns Nothing rather than throwing, so callers must test the result
                ' for Nothing.
                If dr Is Nothing OrElse dr.Length = 0 Then
                    Return Nothing
                End If

                ' When several rows match, only the first in the order Select returns them is
                ' given back.
                Return dr(0)

            Catch ex As System.Threading.ThreadAbortException
                ' Unlike Delete, the abort is rethrown without being passed to PT.Exception.
                Throw
            Catch ex As Exception
                PT.Exception(ex)
                Throw New ApplicationException("clsDbSALES.LookupDataRowFromTable: Error filtering data in table ""SALES"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Looks for records that match the given condition in the specified DataTable.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(dtTable As clsDtSALES, ParamArray aspParams() As SqlParameter) As clsDtSALES
        Using PT As New modPerformance.TraceObject

            Dim strSelectParts As New List(Of String)
            Dim dtReturnTable As clsDtSALES

            Try
                ' Matches go into a fresh clsDtSALES built by the public constructor, so the
                ' source table is never changed.
                dtReturnTable = New clsDtSALES

                ' Builds the same filter as LookupDataRowFromTable, with the same type rules and
                ' the same rejection of DBNull and other unsupported values.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    If TypeOf spParam.Value Is String Then
                        strSelectParts.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        strSelectParts.Add(spParam.ParameterName.Substring(1) & " = " & CBool(spParam.Value))
                    ElseIf TypeOf spParam.Value Is DateTime Then
                        strSelectParts.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        strSelectParts.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        strSelectParts.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                Dim dr() As clsDrSALES = CType(dtTable.Select(String.Join(" AND ", strSelectParts.ToArray)), clsDrSALES())
                If Not dr Is Nothing Then
                    For Each drItem As clsDrSALES In dr
                        ' ImportRow copies each matched row's values and row state into the new
                        ' table; the rows in dtTable stay where they are.
                        dtReturnTable.ImportRow(drItem)
                    Next
                End If

            Catch ex As System.Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                PT.Exception(ex)
                Throw New ApplicationException("clsDbSALES.LookupDataTableFromTable: Error filtering data in table ""SALES"": " & ex.Message, ex)
            End Try

            ' When nothing matches, the result is an empty table, not Nothing.
            Return dtReturnTable
        End Using
    End Function

#End Region

#Region "Parameter Helpers"

    ''' <summary>
    ''' Creates a new SqlParameter of SqlDbType BigInt and sets it's ParameterName
    ''' to "@fldSaleID".
    ''' </summary>
    Friend Shared Function ParamfldSaleID(ByVal lngfldSaleID As Long) As SqlParameter
        ' The value is a non-nullable Long, so this parameter never carries DBNull.
        Return New SqlParameter With {.ParameterName = "@fldSaleID", .SqlDbType = SqlDbType.BigInt, .Value = lngfldSaleID}
    End Function

    ''' <summary>
    ''' Creates a new SqlParameter of SqlDbType DateTime and sets it's ParameterName
    ''' to "@fldSaleDateTime".
    ''' </summary>
    Friend Shared Function ParamfldSaleDateTime(ByVal dtfldSaleDateTime As Date) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldSaleDateTime", .SqlDbType = SqlDbType.DateTime, .Value = dtfldSaleDateTime}
    End Function

    ''' <summary>
    ''' Creates a new SqlParameter of SqlDbType SmallInt and sets it's ParameterName
    ''' to "@fldOperatorCode".
    ''' </summary>
    Friend Shared Function ParamfldOperatorCode(ByVal shtfldOperatorCode As Nullable(Of Short)) As SqlParameter
        ' The nullable helpers set name, type and value one step at a time so that a missing value
        ' can be turned into DBNull.
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldOperatorCode"
        spParam.SqlDbType = SqlDbType.SmallInt
        ' An empty Nullable becomes DBNull.Value, which ADO.NET sends to the server as SQL NULL.
        If Not shtfldOperatorCode.HasValue Then
            spParam.Value = DBNull.Value
        Else
            ' The boxed Nullable holding a value arrives as the plain Short.
            spParam.Value = shtfldOperatorCode
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Creates a new SqlParameter of SqlDbType BigInt and sets it's ParameterName
    ''' to "@fldCustomerID".
    ''' </summary>
    Friend Shared Function ParamfldCustomerID(ByVal lngfldCustomerID As Long) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@fldCustomerID", .SqlDbType = SqlDbType.BigInt, .Value = lngfldCustomerID}
    End Function

    ''' <summary>
    ''' Creates a new SqlParameter of SqlDbType Money and sets it's ParameterName
    ''' to "@fldSaleMoneyReceived".
    ''' </summary>
    Friend Shared Function ParamfldSaleMoneyReceived(ByVal decfldSaleMoneyReceived As Nullable(Of Decimal)) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldSaleMoneyReceived"
        spParam.SqlDbType = SqlDbType.Money
        If Not decfldSaleMoneyReceived.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decfldSaleMoneyReceived
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Creates a new SqlParameter of SqlDbType BigInt and sets it's ParameterName
    ''' to "@fldDiscountResonID".
    ''' </summary>
    Friend Shared Function ParamfldDiscountResonID(ByVal lngfldDiscountResonID As Nullable(Of Long)) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldDiscountResonID"
        spParam.SqlDbType = SqlDbType.BigInt
        If Not lngfldDiscountResonID.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = lngfldDiscountResonID
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Creates a new SqlParameter of SqlDbType BigInt and sets it's ParameterName
    ''' to "@fldDiscountTypeID".
    ''' </summary>
    Friend Shared Function ParamfldDiscountTypeID(ByVal lngfldDiscountTypeID As Nullable(Of Long)) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldDiscountTypeID"
        spParam.SqlDbType = SqlDbType.BigInt
        If Not lngfldDiscountTypeID.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = lngfldDiscountTypeID
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Creates a new SqlParameter of SqlDbType Money and sets it's ParameterName
    ''' to "@fldSaleDiscount".
    ''' </summary>
    Friend Shared Function ParamfldSaleDiscount(ByVal decfldSaleDiscount As Nullable(Of Decimal)) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldSaleDiscount"
        spParam.SqlDbType = SqlDbType.Money
        If Not decfldSaleDiscount.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decfldSaleDiscount
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Creates a new SqlParameter of SqlDbType VarChar and sets it's ParameterName
    ''' to "@fldSaleInvoiceNumber".
    ''' </summary>
    Friend Shared Function ParamfldSaleInvoiceNumber(ByVal strfldSaleInvoiceNumber As String) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldSaleInvoiceNumber"
        spParam.SqlDbType = SqlDbType.VarChar
        ' Only Nothing becomes DBNull; an empty string is sent as an empty VarChar.
        If strfldSaleInvoiceNumber Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strfldSaleInvoiceNumber
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Creates a new SqlParameter of SqlDbType VarChar and sets it's ParameterName
    ''' to "@fldSaleInvoiceNumber".
    ''' </summary>
    Friend Shared Function LikeParamfldSaleInvoiceNumber(ByVal strfldSaleInvoiceNumber As String) As SqlParameter
        ' Wraps the text in % wildcards and turns each literal % into [%], so "50%" becomes
        ' "%50[%]%". The name is the same as the equality helper, and Delete in this file compares
        ' with "=", so there the wildcards would be matched as plain characters. A Nothing
        ' argument fails at Replace.
        Return New SqlParameter With {.ParameterName = "@fldSaleInvoiceNumber", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldSaleInvoiceNumber.Replace("%", "[%]") & "%"}
    End Function

    ''' <summary>
    ''' Creates a new SqlParameter of SqlDbType Money and sets it's ParameterName
    ''' to "@fldSaleMarkDown".
    ''' </summary>
    Friend Shared Function ParamfldSaleMarkDown(ByVal decfldSaleMarkDown As Nullable(Of Decimal)) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldSaleMarkDown"
        spParam.SqlDbType = SqlDbType.Money
        If Not decfldSaleMarkDown.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decfldSaleMarkDown
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Creates a new SqlParameter of SqlDbType VarChar and sets it's ParameterName
    ''' to "@fldSaleComputerName".
    ''' </summary>
    Friend Shared Function ParamfldSaleComputerName(ByVal strfldSaleComputerName As String) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldSaleComputerName"
        spParam.SqlDbType = SqlDbType.VarChar
        If strfldSaleComputerName Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strfldSaleComputerName
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Creates a new SqlParameter of SqlDbType VarChar and sets it's ParameterName
    ''' to "@fldSaleComputerName".
    ''' </summary>
    Friend Shared Function LikeParamfldSaleComputerName(ByVal strfldSaleComputerName As String) As SqlParameter
        ' Same wildcard wrapping as LikeParamfldSaleInvoiceNumber, applied to fldSaleComputerName.
        Return New SqlParameter With {.ParameterName = "@fldSaleComputerName", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldSaleComputerName.Replace("%", "[%]") & "%"}
    End Function

    ''' <summary>
    ''' Creates a new SqlParameter of SqlDbType Bit and sets it's ParameterName
    ''' to "@fldSaledHold".
    ''' </summary>
    Friend Shared Function ParamfldSaledHold(ByVal blnfldSaledHold As Nullable(Of Boolean)) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldSaledHold"
        spParam.SqlDbType = SqlDbType.Bit
        If Not blnfldSaledHold.HasValue Then
            spParam.Value = DBNull.Value
        Else
            ' A Boolean value maps to SQL Bit, with 1 for True and 0 for False.
            spParam.Value = blnfldSaledHold
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Creates a new SqlParameter of SqlDbType VarChar and sets it's ParameterName
    ''' to "@fldSaleHoldComment".
    ''' </summary>
    Friend Shared Function ParamfldSaleHoldComment(ByVal strfldSaleHoldComment As String) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldSaleHoldComment"
        spParam.SqlDbType = SqlDbType.VarChar
        If strfldSaleHoldComment Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strfldSaleHoldComment
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Creates a new SqlParameter of SqlDbType VarChar and sets it's ParameterName
    ''' to "@fldSaleHoldComment".
    ''' </summary>
    Friend Shared Function LikeParamfldSaleHoldComment(ByVal strfldSaleHoldComment As String) As SqlParameter
        ' Same wildcard wrapping and % escaping as the other LikeParam helpers, for
        ' fldSaleHoldComment.
        Return New SqlParameter With {.ParameterName = "@fldSaleHoldComment", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldSaleHoldComment.Replace("%", "[%]") & "%"}
    End Function

    ''' <summary>
    ''' Creates a new SqlParameter of SqlDbType BigInt and sets it's ParameterName
    ''' to "@fldSalesShiftID".
    ''' </summary>
    Friend Shared Function ParamfldSalesShiftID(ByVal lngfldSalesShiftID As Nullable(Of Long)) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldSalesShiftID"
        spParam.SqlDbType = SqlDbType.BigInt
        If Not lngfldSalesShiftID.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = lngfldSalesShiftID
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Creates a new SqlParameter of SqlDbType Money and sets it's ParameterName
    ''' to "@fldSaleGrandTotalEx".
    ''' </summary>
    Friend Shared Function ParamfldSaleGrandTotalEx(ByVal decfldSaleGrandTotalEx As Nullable(Of Decimal)) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldSaleGrandTotalEx"
        spParam.SqlDbType = SqlDbType.Money
        If Not decfldSaleGrandTotalEx.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decfldSaleGrandTotalEx
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Creates a new SqlParameter of SqlDbType VarChar and sets it's ParameterName
    ''' to "@fldSalePostcode".
    ''' </summary>
    Friend Shared Function ParamfldSalePostcode(ByVal strfldSalePostcode As String) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldSalePostcode"
        spParam.SqlDbType = SqlDbType.VarChar
        If strfldSalePostcode Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strfldSalePostcode
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Creates a new SqlParameter of SqlDbType VarChar and sets it's ParameterName
    ''' to "@fldSalePostcode".
    ''' </summary>
    Friend Shared Function LikeParamfldSalePostcode(ByVal strfldSalePostcode As String) As SqlParameter
        ' Same wildcard wrapping for fldSalePostcode; an empty string gives "%%", which matches
        ' any non-NULL value.
        Return New SqlParameter With {.ParameterName = "@fldSalePostcode", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldSalePostcode.Replace("%", "[%]") & "%"}
    End Function

    ''' <summary>
    ''' Creates a new SqlParameter of SqlDbType Bit and sets it's ParameterName
    ''' to "@fldSaleComplete".
    ''' </summary>
    Friend Shared Function ParamfldSaleComplete(ByVal blnfldSaleComplete As Nullable(Of Boolean)) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldSaleComplete"
        spParam.SqlDbType = SqlDbType.Bit
        If Not blnfldSaleComplete.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnfldSaleComplete
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Creates a new SqlParameter of SqlDbType VarChar and sets it's ParameterName
    ''' to "@fldSaleInTender".
    ''' </summary>
    Friend Shared Function ParamfldSaleInTender(ByVal strfldSaleInTender As String) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldSaleInTender"
        spParam.SqlDbType = SqlDbType.VarChar
        If strfldSaleInTender Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strfldSaleInTender
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Creates a new SqlParameter of SqlDbType VarChar and sets it's ParameterName
    ''' to "@fldSaleInTender".
    ''' </summary>
    Friend Shared Function LikeParamfldSaleInTender(ByVal strfldSaleInTender As String) As SqlParameter
        ' Same wildcard wrapping for fldSaleInTender.
        Return New SqlParameter With {.ParameterName = "@fldSaleInTender", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldSaleInTender.Replace("%", "[%]") & "%"}
    End Function

    ''' <summary>
    ''' Creates a new SqlParameter of SqlDbType Money and sets it's ParameterName
    ''' to "@fldSaleTaxTotal".
    ''' </summary>
    Friend Shared Function ParamfldSaleTaxTotal(ByVal decfldSaleTaxTotal As Nullable(Of Decimal)) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@fldSaleTaxTotal"
        spParam.SqlDbType = SqlDbType.Money
        If Not decfldSaleTaxTotal.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decfldSaleTaxTotal
        End If
        Return spParam
    End Function

#End Region

    ''' <summary>
    ''' Returns the sales for one shift that are neither held nor complete, newest first, as an
    ''' untyped DataTable named "Sales".
    ''' </summary>
    Friend Shared Function GetIncompleteSalesForShift(lngShiftID As Long) As DataTable
        Using PT As New modPerformance.TraceObject
            Try
                ' The same eighteen columns, in the same order, are selected by GetSalesForDay and
                ' GetCompleteSaleListReverseOrder, so their result tables share one layout.
                Dim strFields As String = "[fldSaleID], [fldSaleDateTime], [fldCustomerID], [fldSaleMoneyReceived], [fldSaleDiscount], [fldDiscountTypeID], [fldDiscountResonID], [fldSaleMarkDown], [fldSaleInvoiceNumber], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSaleGrandTotalEx], [fldSalesShiftID], [fldOperatorCode], [fldSalePostcode], [fldSaleComplete], [fldSaleTaxTotal]"
                ' Held sales (fldSaledHold = 1) and completed sales are both excluded; rows where
                ' either flag is NULL are also left out, because a comparison with NULL is not
                ' true.
                Dim strSQL As String = "SELECT " & strFields & " FROM [Sales] " &
                    "WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldSaledHold] = 0 AND [fldSaleComplete] = 0 " &
                    "ORDER BY [fldSaleDateTime] DESC"

                ' A new connection is opened for each call, so this query does not join any
                ' caller's transaction.
                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlComm As New SqlCommand(strSQL, sqlConn)
                        ' AddWithValue infers BigInt from the Long argument.
                        sqlComm.Parameters.AddWithValue("@fldSalesShiftID", lngShiftID)
                        Using sqlDA As New SqlDataAdapter(sqlComm)
                            Dim dt As New DataTable("Sales")
                            sqlDA.Fill(dt)
                            ' Returning from inside the Using blocks still disposes the adapter,
                            ' the command and the connection, which closes the connection.
                            Return dt
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                PT.Exception(ex)
                Throw
            Catch ex As Exception
                PT.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetIncompleteSalesForShift: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns every completed sale whose time falls on the calendar day of dDate, newest first;
    ''' the time part of dDate is ignored.
    ''' </summary>
    Friend Shared Function GetSalesForDay(dDate As Date) As DataTable
        Using PT As New modPerformance.TraceObject
            Try
                Dim strFields As String = "[fldSaleID], [fldSaleDateTime], [fldCustomerID], [fldSaleMoneyReceived], [fldSaleDiscount], [fldDiscountTypeID], [fldDiscountResonID], [fldSaleMarkDown], [fldSaleInvoiceNumber], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSaleGrandTotalEx], [fldSalesShiftID], [fldOperatorCode], [fldSalePostcode], [fldSaleComplete], [fldSaleTaxTotal]"
                ' The range is half-open, from midnight up to but not including the next midnight,
                ' so no sale is counted on two days.
                Dim strSQL As String = "SELECT " & strFields & " FROM [Sales] " &
                    "WHERE [fldSaleComplete] = 1 AND [fldSaleDateTime] >= @Date AND [fldSaleDateTime] < @Date2 " &
                    "ORDER BY [fldSaleDateTime] DESC"

                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlComm As New SqlCommand(strSQL, sqlConn)
                        ' For a dDate at 15:30, @Date is 00:00 that day and @Date2 is 00:00 the
                        ' next day, so a sale at 23:59:59.997 is included and one at the next
                        ' midnight is not.
                        sqlComm.Parameters.AddWithValue("@Date", dDate.Date)
                        sqlComm.Parameters.AddWithValue("@Date2", dDate.Date.AddDays(1))
                        Using sqlDA As New SqlDataAdapter(sqlComm)
                            Dim dt As New DataTable("Sales")
                            sqlDA.Fill(dt)
                            Return dt
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                PT.Exception(ex)
                Throw
            Catch ex As Exception
                PT.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetIncompleteSalesForShift: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns fldSaleGrandTotalEx for one sale.
    ''' </summary>
    Friend Shared Function GetSaleTotal(ByVal lngSaleID As Long) As Decimal
        Using PT As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [fldSaleGrandTotalEx] FROM [Sales] WHERE [fldSaleID] = @fldSaleID"

                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlComm As New SqlCommand(strSQL, sqlConn)
                        sqlComm.Parameters.AddWithValue("@fldSaleID", lngSaleID)
                        ' ExecuteScalar gives Nothing when no row matches and DBNull.Value when
                        ' the column is NULL.
                        Dim value As Object = sqlComm.ExecuteScalar()
                        If (Not value Is Nothing) AndAlso (Not value Is DBNull.Value) Then
                            ' In both of those cases the function ends without a Return, and
                            ' Visual Basic then yields the Decimal default, 0D, so a missing sale
                            ' and a zero total look the same to the caller.
                            Return CDec(value)
                        End If
                    End Using
                    sqlConn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                PT.Exception(ex)
                Throw
            Catch ex As Exception
                PT.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetSaleTotal: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns every completed, non-held sale across all shifts and dates, newest first; the result
    ''' has no limit on rows.
    ''' </summary>
    Friend Shared Function GetCompleteSaleListReverseOrder() As DataTable
        Using PT As New modPerformance.TraceObject
            Try
                Dim strFields As String = "[fldSaleID], [fldSaleDateTime], [fldCustomerID], [fldSaleMoneyReceived], [fldSaleDiscount], [fldDiscountTypeID], [fldDiscountResonID], [fldSaleMarkDown], [fldSaleInvoiceNumber], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSaleGrandTotalEx], [fldSalesShiftID], [fldOperatorCode], [fldSalePostcode], [fldSaleComplete], [fldSaleTaxTotal]"
                ' Unlike GetIncompleteSalesForShift, this query takes no parameters, so the
                ' adapter runs the text as it stands.
                Dim strSQL As String = "SELECT " & strFields & " FROM [Sales] WHERE [fldSaledHold] = 0 AND [fldSaleComplete] = 1 ORDER BY [fldSaleDateTime] DESC"

                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlComm As New SqlCommand(strSQL, sqlConn)
                        Using sqlDA As New SqlDataAdapter(sqlComm)
                            Dim dt As New DataTable("Sales")
                            sqlDA.Fill(dt)
                            Return dt
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                PT.Exception(ex)
                Throw
            Catch ex As Exception
                PT.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetCompleteSaleListReverseOrder: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    Partial Public Class clsDtSALES
        Inherits Global.System.Data.TypedTableBase(Of clsDrSALES)

#Region "Class Specific Code"

#End Region


        ''' <summary>
        ''' The parameterless constructor gives the table the fixed name SALES and runs InitClass
        ''' between BeginInit and EndInit.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "SALES"
            ' BeginInit and EndInit bracket InitClass so that the table's setup happens as one
            ' initialization.
            Me.BeginInit()
            InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies table-level settings from another DataTable without copying its columns or rows.
        ''' The source table must belong to a DataSet, because its settings are compared with
        ''' table.DataSet.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New()
            Me.TableName = table.TableName
            ' CaseSensitive, Locale and Namespace are copied only where the source table differs
            ' from its DataSet; otherwise this table keeps its own values.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            ' Prefix and MinimumCapacity are copied unconditionally.
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' Used when the table is deserialized: the base class restores it from info and context,
        ''' then InitVars runs; InitClass is not called on this path.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        ''' <summary>
        ''' Exposes the column held in m_dcfldSaleID.
        ''' </summary>
        Public ReadOnly Property fldSaleIDColumn() As DataColumn
            Get
                Return m_dcfldSaleID
            End Get
        End Property

    End Class

End Class
