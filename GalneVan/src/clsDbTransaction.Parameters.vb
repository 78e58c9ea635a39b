' Builds SqlParameter objects for the Transaction table's columns and uses them in two ways: as
' filters applied in memory to an already loaded clsDtTransaction, and as the parameter of a query
' that fetches one stock row from SQL Server. Each Param helper names its parameter after a column
' with a leading '@'. LookupDataTableFromTable strips that '@' to recover the column name, so
' parameter names and column names must stay in step. Nullable helpers turn a missing value into
' DBNull.Value. The Like helpers escape pattern characters and wrap the text in '%' for substring
' matching.
Imports System.Data.SqlClient
Imports System.Globalization

Partial Public NotInheritable Class clsDbTransaction

    ''' <summary>
    ''' Filters the rows of a transaction table by the given parameters and returns them as a new table.
    ''' </summary>
    ''' <param name="dtTable">Table to filter</param>
    ''' <param name="aspParams">Parameters whose names and values form the filter</param>
    ''' <returns></returns>
    Friend Shared Function LookupDataTableFromTable(dtTable As clsDtTransaction, ParamArray aspParams As SqlParameter()) As clsDtTransaction
        ' The Using block disposes the trace object on every exit, including the rethrow paths
        ' below. Any failure other than a thread abort is passed to the trace object.
        Using objTrace As New modPerformance.TraceObject()
            Dim lstFilters As New List(Of String)
            Dim spParam As SqlParameter
            Dim adrRows As clsDrTransaction()
            Dim drRow As clsDrTransaction
            Dim dtResult As clsDtTransaction

            Try
                ' Matches are copied into a new, empty typed table, so dtTable itself is never
                ' modified and the result shares no row objects with it.
                dtResult = New clsDtTransaction()

                For Each spParam In aspParams
                    ' The '@' is required because every branch below takes Substring(1) as the
                    ' column name. A missing '@' raises an error that the Catch below wraps like
                    ' any other failure.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    If TypeOf spParam.Value Is String Then
                        ' Strings are quoted, with embedded single quotes doubled for the filter
                        ' syntax; for example, the value it's becomes 'it''s'. Strings are tested
                        ' before IsNumeric, so a numeric-looking string such as "12" is compared
                        ' as the text '12'.
                        lstFilters.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        ' Booleans are written as the quoted text CStr produces, either 'True' or
                        ' 'False'.
                        lstFilters.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(CBool(spParam.Value)) & "'")
                    ElseIf TypeOf spParam.Value Is Date Then
                        ' Dates use the #...# literal of the filter syntax, in invariant
                        ' month/day/year order with seven fractional digits. The comparison is
                        ' therefore exact to the tick and does not depend on the current culture.
                        lstFilters.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        ' Numbers are formatted with the invariant number format so the decimal
                        ' separator is always a period. In a culture with a comma separator, 2.5
                        ' would otherwise become 2,5 and break the expression.
                        lstFilters.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        lstFilters.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")
                    Else
                        ' Any other type is rejected, including the DBNull.Value produced by the
                        ' nullable helpers, so no IS NULL condition can be built here. A value of
                        ' Nothing throws on GetType instead, and the Catch wraps that exception
                        ' too.
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType().ToString() & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' Conditions are joined with AND, so a row must match every parameter. For
                ' example, @fldProductCode "A1" and @fldTransactionFresh True give fldProductCode
                ' = 'A1' AND fldTransactionFresh = 'True'. With no parameters the filter string is
                ' empty, and Select returns all rows.
                adrRows = DirectCast(dtTable.Select(String.Join(" AND ", lstFilters.ToArray())), clsDrTransaction())

                If adrRows IsNot Nothing Then
                    For Each drRow In adrRows
                        ' ImportRow copies each matched row's values and row state into dtResult
                        ' by column name and leaves the source row in dtTable.
                        dtResult.ImportRow(drRow)
                    Next
                End If

            Catch exAbort As Threading.ThreadAbortException
                ' Thread aborts are rethrown untouched, so they are neither traced nor wrapped.
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Every other failure, including the validation errors thrown above, is traced and
                ' then rewrapped with the method and table name. The original exception is kept as
                ' InnerException.
                Throw New ApplicationException("clsDbTransaction.LookupDataTableFromTable: Error filtering data in table ""Transaction"": " & ex.Message, ex)
            End Try

            Return dtResult
        End Using
    End Function

    ''' <summary>
    ''' Non-nullable helpers like this one always send a value. The name must equal the column name
    ''' with '@' in front, or LookupDataTableFromTable would filter on a different column.
    ''' </summary>
    Friend Shared Function ParamfldTransactionID(lngfldTransactionID As Long) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@fldTransactionID", .SqlDbType = SqlDbType.BigInt, .Value = lngfldTransactionID}
    End Function

    Friend Shared Function ParamfldProductCode(strfldProductCode As String) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@fldProductCode", .SqlDbType = SqlDbType.VarChar, .Value = strfldProductCode}
    End Function

    Friend Shared Function LikeParamfldProductCode(strfldProductCode As String) As SqlParameter
        ' Escapes LIKE wildcards, then wraps the text in '%' so the input matches as a literal
        ' substring. '[' is escaped first; escaping it later would also catch the brackets just
        ' added around '%' and '_'. Example: 5%_a[ becomes %5[%][_]a[[]%. A Nothing argument
        ' throws on Replace, so these helpers have no NULL form.
        Return New SqlParameter() With {.ParameterName = "@fldProductCode", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldProductCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    Friend Shared Function ParamfldGradeCode(strfldGradeCode As String) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@fldGradeCode", .SqlDbType = SqlDbType.VarChar, .Value = strfldGradeCode}
    End Function

    Friend Shared Function LikeParamfldGradeCode(strfldGradeCode As String) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@fldGradeCode", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldGradeCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    Friend Shared Function ParamfldTransactionFresh(blnfldTransactionFresh As Boolean) As SqlParameter
        ' Booleans are sent as Bit, so True and False reach SQL Server as 1 and 0.
        Return New SqlParameter() With {.ParameterName = "@fldTransactionFresh", .SqlDbType = SqlDbType.Bit, .Value = blnfldTransactionFresh}
    End Function

    Friend Shared Function ParamfldPackageCode(strfldPackageCode As String) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@fldPackageCode", .SqlDbType = SqlDbType.VarChar, .Value = strfldPackageCode}
    End Function

    Friend Shared Function LikeParamfldPackageCode(strfldPackageCode As String) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@fldPackageCode", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldPackageCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    Friend Shared Function ParamfldTransactionDateTime(dtfldTransactionDateTime As Date) As SqlParameter
        ' The SQL Server datetime type starts at the year 1753, so Date.MinValue is out of range
        ' when the command runs. Stored times are rounded to increments of about 1/300 second.
        Return New SqlParameter() With {.ParameterName = "@fldTransactionDateTime", .SqlDbType = SqlDbType.DateTime, .Value = dtfldTransactionDateTime}
    End Function

    Friend Shared Function ParamfldTransactionExpiryOffset(intfldTransactionExpiryOffset As Integer) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@fldTransactionExpiryOffset", .SqlDbType = SqlDbType.Int, .Value = intfldTransactionExpiryOffset}
    End Function

    Friend Shared Function ParamfldTransactionExpiryDate(dtfldTransactionExpiryDate As Date) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@fldTransactionExpiryDate", .SqlDbType = SqlDbType.DateTime, .Value = dtfldTransactionExpiryDate}
    End Function

    ''' <summary>
    ''' Nullable helpers map a missing value to DBNull.Value, which the database receives as NULL. A
    ''' present value is passed on as the underlying Integer.
    ''' </summary>
    Friend Shared Function ParamfldTransactionPieces(intfldTransactionPieces As Integer?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@fldTransactionPieces"
        spParam.SqlDbType = SqlDbType.Int
        If Not intfldTransactionPieces.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = intfldTransactionPieces
        End If
        Return spParam
    End Function

    Friend Shared Function ParamfldTransactionNetWeight(decfldTransactionNetWeight As Decimal) As SqlParameter
        ' Net weight is sent as Money, which holds four decimal places. fldTransactionActualWeight
        ' further down uses Decimal instead.
        Return New SqlParameter() With {.ParameterName = "@fldTransactionNetWeight", .SqlDbType = SqlDbType.Money, .Value = decfldTransactionNetWeight}
    End Function

    Friend Shared Function ParamfldTransactionExport(blnfldTransactionExport As Boolean) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@fldTransactionExport", .SqlDbType = SqlDbType.Bit, .Value = blnfldTransactionExport}
    End Function

    Friend Shared Function ParamfldOperatorCode(shtfldOperatorCode As Short) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@fldOperatorCode", .SqlDbType = SqlDbType.SmallInt, .Value = shtfldOperatorCode}
    End Function

    Friend Shared Function ParamfldTransactionCarton(blnfldTransactionCarton As Boolean) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@fldTransactionCarton", .SqlDbType = SqlDbType.Bit, .Value = blnfldTransactionCarton}
    End Function

    Friend Shared Function ParamfldProductEAN(lngfldProductEAN As Long?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@fldProductEAN"
        spParam.SqlDbType = SqlDbType.BigInt
        If Not lngfldProductEAN.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = lngfldProductEAN
        End If
        Return spParam
    End Function

    Friend Shared Function ParamfldTransactionStateID(lngfldTransactionStateID As Long?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@fldTransactionStateID"
        spParam.SqlDbType = SqlDbType.BigInt
        If Not lngfldTransactionStateID.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = lngfldTransactionStateID
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Passing no value here stores NULL, which GetStockTransaction counts the same as false.
    ''' </summary>
    Friend Shared Function ParamfldTransactionSold(blnfldTransactionSold As Boolean?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@fldTransactionSold"
        spParam.SqlDbType = SqlDbType.Bit
        If Not blnfldTransactionSold.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnfldTransactionSold
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' For string helpers only Nothing becomes NULL; any other string, however short, is sent as
    ''' given.
    ''' </summary>
    Friend Shared Function ParamfldTransactionPC(strfldTransactionPC As String) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@fldTransactionPC"
        spParam.SqlDbType = SqlDbType.VarChar
        If strfldTransactionPC Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strfldTransactionPC
        End If
        Return spParam
    End Function

    Friend Shared Function LikeParamfldTransactionPC(strfldTransactionPC As String) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@fldTransactionPC", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldTransactionPC.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    Friend Shared Function ParamfldBatchID(lngfldBatchID As Long?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@fldBatchID"
        spParam.SqlDbType = SqlDbType.BigInt
        If Not lngfldBatchID.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = lngfldBatchID
        End If
        Return spParam
    End Function

    Friend Shared Function ParamfldTrasnactionMark(blnfldTrasnactionMark As Boolean?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@fldTrasnactionMark"
        spParam.SqlDbType = SqlDbType.Bit
        If Not blnfldTrasnactionMark.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnfldTrasnactionMark
        End If
        Return spParam
    End Function

    Friend Shared Function ParamfldTrasnactionNote(strfldTrasnactionNote As String) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@fldTrasnactionNote"
        spParam.SqlDbType = SqlDbType.VarChar
        If strfldTrasnactionNote Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strfldTrasnactionNote
        End If
        Return spParam
    End Function

    Friend Shared Function LikeParamfldTrasnactionNote(strfldTrasnactionNote As String) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@fldTrasnactionNote", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldTrasnactionNote.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    Friend Shared Function ParamfldTransactionSupplier(strfldTransactionSupplier As String) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@fldTransactionSupplier"
        spParam.SqlDbType = SqlDbType.VarChar
        If strfldTransactionSupplier Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strfldTransactionSupplier
        End If
        Return spParam
    End Function

    Friend Shared Function LikeParamfldTransactionSupplier(strfldTransactionSupplier As String) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@fldTransactionSupplier", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldTransactionSupplier.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    Friend Shared Function ParamfldTransactionPrice(decfldTransactionPrice As Decimal?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@fldTransactionPrice"
        spParam.SqlDbType = SqlDbType.Money
        If Not decfldTransactionPrice.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decfldTransactionPrice
        End If
        Return spParam
    End Function

    Friend Shared Function ParamfldTransactionCustomer(strfldTransactionCustomer As String) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@fldTransactionCustomer"
        spParam.SqlDbType = SqlDbType.VarChar
        If strfldTransactionCustomer Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strfldTransactionCustomer
        End If
        Return spParam
    End Function

    Friend Shared Function LikeParamfldTransactionCustomer(strfldTransactionCustomer As String) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@fldTransactionCustomer", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldTransactionCustomer.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    Friend Shared Function ParamfldTransactionTareWeight(decfldTransactionTareWeight As Decimal?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@fldTransactionTareWeight"
        spParam.SqlDbType = SqlDbType.Money
        If Not decfldTransactionTareWeight.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decfldTransactionTareWeight
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' fldExternalSerial is sent as NVarChar, while the other text helpers in this class use
    ''' VarChar.
    ''' </summary>
    Friend Shared Function ParamfldExternalSerial(strfldExternalSerial As String) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@fldExternalSerial"
        spParam.SqlDbType = SqlDbType.NVarChar
        If strfldExternalSerial Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strfldExternalSerial
        End If
        Return spParam
    End Function

    Friend Shared Function LikeParamfldExternalSerial(strfldExternalSerial As String) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@fldExternalSerial", .SqlDbType = SqlDbType.NVarChar, .Value = "%" & strfldExternalSerial.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    Friend Shared Function ParamfldIsProcessed(blnfldIsProcessed As Boolean?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@fldIsProcessed"
        spParam.SqlDbType = SqlDbType.Bit
        If Not blnfldIsProcessed.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnfldIsProcessed
        End If
        Return spParam
    End Function

    Friend Shared Function ParamfldTransactionActualWeight(decfldTransactionActualWeight As Decimal?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@fldTransactionActualWeight"
        spParam.SqlDbType = SqlDbType.Decimal
        If Not decfldTransactionActualWeight.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decfldTransactionActualWeight
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Retrieve the oldest unsold stock transaction of a product.
    ''' </summary>
    ''' <param name="scConnection">Open connection to use</param>
    ''' <param name="strProductCode">Product code to look up</param>
    ''' <returns></returns>
    Public Shared Function GetStockTransaction(scConnection As SqlConnection, strProductCode As String) As clsDrTransaction
        ' Stays Nothing when no row meets the conditions of the query.
        Dim drResult As clsDrTransaction = Nothing

        Try
            ' Picks the single oldest row of the product by fldTransactionDateTime. Candidates
            ' need a net weight of at least 0.001 and fldTransactionSold either NULL or 0. The
            ' SELECT list leaves out fldExternalSerial, fldIsProcessed and
            ' fldTransactionActualWeight, so those fields of the returned row keep their column
            ' defaults.
            Dim strSQL As String = "SELECT TOP 1 [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight] FROM [Transaction] WHERE [fldTransactionNetWeight] >= 0.001 AND [fldProductCode] = @ProductCode AND ([fldTransactionSold] IS NULL OR [fldTransactionSold] = 0) ORDER BY [fldTransactionDateTime] ASC;"

            Using scCommand As New SqlCommand(strSQL, scConnection)
                ' Allows the query 30 seconds before SqlClient raises a timeout, which the Catch
                ' below then wraps.
                scCommand.CommandTimeout = 30
                ' The product code is passed as an NVarChar parameter instead of being
                ' concatenated into the SQL text.
                scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode

                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    Using dtTransactions As New clsDtTransaction()
                        ' Fill opens scConnection itself if it is closed and closes it again
                        ' afterward; an already open connection is left open.
                        sdaAdapter.Fill(dtTransactions)
                        If dtTransactions.Rows.Count > 0 Then
                            ' Row 0 is the only possible row because of TOP 1.
                            drResult = DirectCast(dtTransactions.Rows(0), clsDrTransaction)
                        End If
                    End Using
                End Using
            End Using

        Catch exAbort As Threading.ThreadAbortException
            ' Thread aborts pass through unchanged, as in LookupDataTableFromTable.
            Throw
        Catch ex As Exception
            ' Other errors are wrapped with the method and table name. Unlike
            ' LookupDataTableFromTable, nothing is traced here.
            Throw New ApplicationException("clsDbTransaction.GetStockTransaction: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
        End Try

        Return drResult
    End Function

End Class
