' Updates rows of the Customer table, matched by fldCustomerID, on an open SqlConnection that the
' caller supplies. There are four overloads: one takes explicit values, one takes a clsDrCustomer
' row, one takes a chosen set of SqlParameters, and one takes explicit values inside the caller's
' SqlTransaction. Each overload builds a parameterized UPDATE and runs it once with a 60-second
' timeout, inside a trace object that records any exception. Thread aborts are rethrown unchanged,
' and every other failure is rethrown as an ApplicationException that names the table and carries
' the inner message. Opening and closing the connection, and committing or rolling back a
' transaction, are left to the caller.
Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbCustomer

#Region " Field Name Constants "

#End Region

#Region " Update "

    ''' <summary>
    ''' Writes all eighteen non-key columns of the Customer rows whose fldCustomerID equals
    ''' lngfldCustomerID. Every column is overwritten, even if the caller means to change only one,
    ''' so partial changes go through the ParamArray overload. For the optional strings, Nothing
    ''' becomes SQL NULL, and so does each Nullable argument that has no value.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal lngfldCustomerID As Long, ByVal strfldCustomerCode As String, ByVal strfldCustomerName As String, ByVal strfldCustomerAddress As String, ByVal strfldCustomerCity As String, ByVal strfldCustomerState As String, ByVal strfldCustomerPostcode As String, ByVal strfldCustomerTel As String, ByVal strfldCustomerFax As String, ByVal strfldCustomerEmail As String, ByVal strfldCustomerWeb As String, ByVal strfldCustomerABN As String, ByVal strfldCustomerContact1 As String, ByVal strfldCustomerContact2 As String, ByVal blnfldCustomerActive As Nullable(Of Boolean), ByVal lngfldCustomerPoints As Nullable(Of Long), ByVal blnIsPosCustomer As Nullable(Of Boolean), ByVal lngPosDiscountTypeID As Nullable(Of Long), ByVal lngPosDiscountReasonID As Nullable(Of Long))
        ' The trace object is disposed on every exit from the method, whether by normal return or
        ' by exception. Its Exception method is called before each rethrow below.
        Using objTrace As New modPerformance.TraceObject()
            Try
                ' The statement text is fixed, so values reach the server only through the named
                ' parameters added below. The WHERE clause keys on fldCustomerID alone.
                Dim strSql As String = "UPDATE [Customer] SET [fldCustomerCode] = @fldCustomerCode, [fldCustomerName] = @fldCustomerName, [fldCustomerAddress] = @fldCustomerAddress, [fldCustomerCity] = @fldCustomerCity, [fldCustomerState] = @fldCustomerState, [fldCustomerPostcode] = @fldCustomerPostcode, [fldCustomerTel] = @fldCustomerTel, [fldCustomerFax] = @fldCustomerFax, [fldCustomerEmail] = @fldCustomerEmail, [fldCustomerWeb] = @fldCustomerWeb, [fldCustomerABN] = @fldCustomerABN, [fldCustomerContact1] = @fldCustomerContact1, [fldCustomerContact2] = @fldCustomerContact2, [fldCustomerActive] = @fldCustomerActive, [fldCustomerPoints] = @fldCustomerPoints, [IsPosCustomer] = @IsPosCustomer, [PosDiscountTypeID] = @PosDiscountTypeID, [PosDiscountReasonID] = @PosDiscountReasonID WHERE [fldCustomerID] = @fldCustomerID"
                ' The command uses the caller's connection, which must already be open; the method
                ' neither opens nor closes it. This overload has no transaction argument, so it
                ' cannot run while the connection has a pending local SqlTransaction, because
                ' SqlClient requires such commands to carry that transaction.
                Using scCommand As New SqlCommand(strSql, scConnection)
                    ' Raises the limit from SqlClient's 30-second default to 60 seconds. A
                    ' longer-running update times out and is reported through the generic catch
                    ' below.
                    scCommand.CommandTimeout = 60
                    ' SqlClient binds parameters by name, so adding the key first, while it
                    ' appears last in the SQL, does no harm.
                    scCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
                    ' Code and name are assigned without a Nothing check, unlike the fields that
                    ' follow. A Nothing here leaves the parameter without a value, which SqlClient
                    ' treats as not supplied, and the statement fails. Callers must therefore
                    ' always provide both.
                    scCommand.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = strfldCustomerCode
                    scCommand.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = strfldCustomerName
                    ' Each optional string follows this pattern. Nothing becomes DBNull.Value, so
                    ' the column is set to SQL NULL, while an empty string is passed through and
                    ' stored as an empty string rather than NULL.
                    If strfldCustomerAddress Is Nothing Then
                        scCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = strfldCustomerAddress
                    End If
                    If strfldCustomerCity Is Nothing Then
                        scCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = strfldCustomerCity
                    End If
                    If strfldCustomerState Is Nothing Then
                        scCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = strfldCustomerState
                    End If
                    If strfldCustomerPostcode Is Nothing Then
                        scCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = strfldCustomerPostcode
                    End If
                    If strfldCustomerTel Is Nothing Then
                        scCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = strfldCustomerTel
                    End If
                    If strfldCustomerFax Is Nothing Then
                        scCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = strfldCustomerFax
                    End If
                    If strfldCustomerEmail Is Nothing Then
                        scCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = strfldCustomerEmail
                    End If
                    If strfldCustomerWeb Is Nothing Then
                        scCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = strfldCustomerWeb
                    End If
                    If strfldCustomerABN Is Nothing Then
                        scCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = strfldCustomerABN
                    End If
                    If strfldCustomerContact1 Is Nothing Then
                        scCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = strfldCustomerContact1
                    End If
                    If strfldCustomerContact2 Is Nothing Then
                        scCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = strfldCustomerContact2
                    End If
                    ' The Nullable arguments are tested with HasValue. Without a value they become
                    ' DBNull; otherwise the boxed underlying value is sent, so
                    ' blnfldCustomerActive = True arrives as bit 1.
                    If Not blnfldCustomerActive.HasValue Then
                        scCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = blnfldCustomerActive
                    End If
                    ' Points follow the same rule: an empty Nullable clears the column to NULL,
                    ' while 0 is stored as 0.
                    If Not lngfldCustomerPoints.HasValue Then
                        scCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = lngfldCustomerPoints
                    End If
                    If Not blnIsPosCustomer.HasValue Then
                        scCommand.Parameters.Add("@IsPosCustomer", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@IsPosCustomer", SqlDbType.Bit).Value = blnIsPosCustomer
                    End If
                    If Not lngPosDiscountTypeID.HasValue Then
                        scCommand.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt).Value = lngPosDiscountTypeID
                    End If
                    If Not lngPosDiscountReasonID.HasValue Then
                        scCommand.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt).Value = lngPosDiscountReasonID
                    End If
                    ' The affected-row count is discarded. An ID that matches no row therefore
                    ' finishes without error and changes nothing.
                    scCommand.ExecuteNonQuery()
                End Using
                Return
            Catch exAbort As ThreadAbortException
                ' A thread abort is logged and rethrown as is rather than wrapped, so callers
                ' still see a ThreadAbortException instead of an ApplicationException.
                objTrace.Exception(exAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Every other failure is logged and then wrapped, including a SqlException, a
                ' timeout or an unopened connection. The new message prefixes the method and table
                ' name to the original text, and the original exception stays available as
                ' InnerException.
                Throw New ApplicationException("clsDbCustomer.Update: Error updating record in table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the same full update, but reads each value from drRow using the class's field-name
    ''' constants. There is no Nothing-to-DBNull translation here, so whatever the row indexer
    ''' returns for a column is sent unchanged.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDbCustomer.clsDrCustomer)
        Using objTrace As New modPerformance.TraceObject()
            Try
                ' The column list repeats the one in the other full-update statements. Keeping the
                ' lists identical keeps every full update writing the same columns.
                Dim strSql As String = "UPDATE [Customer] SET [fldCustomerCode] = @fldCustomerCode, [fldCustomerName] = @fldCustomerName, [fldCustomerAddress] = @fldCustomerAddress, [fldCustomerCity] = @fldCustomerCity, [fldCustomerState] = @fldCustomerState, [fldCustomerPostcode] = @fldCustomerPostcode, [fldCustomerTel] = @fldCustomerTel, [fldCustomerFax] = @fldCustomerFax, [fldCustomerEmail] = @fldCustomerEmail, [fldCustomerWeb] = @fldCustomerWeb, [fldCustomerABN] = @fldCustomerABN, [fldCustomerContact1] = @fldCustomerContact1, [fldCustomerContact2] = @fldCustomerContact2, [fldCustomerActive] = @fldCustomerActive, [fldCustomerPoints] = @fldCustomerPoints, [IsPosCustomer] = @IsPosCustomer, [PosDiscountTypeID] = @PosDiscountTypeID, [PosDiscountReasonID] = @PosDiscountReasonID WHERE [fldCustomerID] = @fldCustomerID"
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The key comes from the same row, so the row identifies its own target
                    ' record. Changing the ID value in the row redirects the update to another
                    ' record.
                    scCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerID)
                    scCommand.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerCode)
                    scCommand.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerName)
                    scCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerAddress)
                    scCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerCity)
                    scCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerState)
                    scCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerPostcode)
                    scCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerTel)
                    scCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerFax)
                    scCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerEmail)
                    scCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerWeb)
                    scCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerABN)
                    scCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerContact1)
                    scCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerContact2)
                    ' The Bit and BigInt columns also take the row value directly. SqlClient
                    ' converts each value when the command executes, so a value of an incompatible
                    ' type fails at that point and is wrapped by the catch below.
                    scCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = drRow(FieldNamefldCustomerActive)
                    scCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerPoints)
                    scCommand.Parameters.Add("@IsPosCustomer", SqlDbType.Bit).Value = drRow(FieldNameIsPosCustomer)
                    scCommand.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt).Value = drRow(FieldNamePosDiscountTypeID)
                    scCommand.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt).Value = drRow(FieldNamePosDiscountReasonID)
                    scCommand.ExecuteNonQuery()
                End Using
                Return
            Catch exAbort As ThreadAbortException
                objTrace.Exception(exAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Update: Error updating record in table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal lngfldCustomerID As Long, ByVal ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject()
            Dim strSql As String
            ' Collects one "[column] = @column" fragment per parameter, in the order the
            ' parameters are given. The fragments are later joined with commas.
            Dim lstSetClauses As New List(Of String)
            Try
                For Each spParam As SqlParameter In aspParams
                    ' This check runs before any SQL is sent. The ApplicationException it raises
                    ' is inside the Try, so the generic catch logs it and wraps it again. The
                    ' resulting message begins with the clsDbCustomer.Update prefix, followed by
                    ' this text.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' TrimStart strips the leading '@' to form the bracketed column name, while
                    ' the untrimmed name stays as the placeholder. This way each column and its
                    ' parameter share one name.
                    lstSetClauses.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters the SET list is empty, the server rejects the statement, and
                ' the error arrives through the generic catch.
                strSql = "UPDATE [Customer] SET " & String.Join(", ", lstSetClauses.ToArray()) & " WHERE [fldCustomerID] = @fldCustomerID"
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The key is always typed BigInt here, whatever types the caller gives the
                    ' other parameters.
                    scCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
                    ' The caller's SqlParameter objects themselves are attached, not copies. Their
                    ' declared types, sizes and values, including DBNull for a NULL, are exactly
                    ' what the server receives.
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
                Return
            Catch exAbort As ThreadAbortException
                objTrace.Exception(exAbort)
                Throw
            Catch ex As Exception
                ' Covers both server errors and the missing-'@' check above, so callers get an
                ' ApplicationException in either case.
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Update: Error updating record in table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the same eighteen-column update, with the same Nothing and Nullable handling as the
    ''' first overload, but enlisted in stTransaction. The change becomes permanent only when the
    ''' caller commits, and it is undone if the caller rolls back. stTransaction must belong to
    ''' scConnection.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldCustomerID As Long, ByVal strfldCustomerCode As String, ByVal strfldCustomerName As String, ByVal strfldCustomerAddress As String, ByVal strfldCustomerCity As String, ByVal strfldCustomerState As String, ByVal strfldCustomerPostcode As String, ByVal strfldCustomerTel As String, ByVal strfldCustomerFax As String, ByVal strfldCustomerEmail As String, ByVal strfldCustomerWeb As String, ByVal strfldCustomerABN As String, ByVal strfldCustomerContact1 As String, ByVal strfldCustomerContact2 As String, ByVal blnfldCustomerActive As Nullable(Of Boolean), ByVal lngfldCustomerPoints As Nullable(Of Long), ByVal blnIsPosCustomer As Nullable(Of Boolean), ByVal lngPosDiscountTypeID As Nullable(Of Long), ByVal lngPosDiscountReasonID As Nullable(Of Long))
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String = "UPDATE [Customer] SET [fldCustomerCode] = @fldCustomerCode, [fldCustomerName] = @fldCustomerName, [fldCustomerAddress] = @fldCustomerAddress, [fldCustomerCity] = @fldCustomerCity, [fldCustomerState] = @fldCustomerState, [fldCustomerPostcode] = @fldCustomerPostcode, [fldCustomerTel] = @fldCustomerTel, [fldCustomerFax] = @fldCustomerFax, [fldCustomerEmail] = @fldCustomerEmail, [fldCustomerWeb] = @fldCustomerWeb, [fldCustomerABN] = @fldCustomerABN, [fldCustomerContact1] = @fldCustomerContact1, [fldCustomerContact2] = @fldCustomerContact2, [fldCustomerActive] = @fldCustomerActive, [fldCustomerPoints] = @fldCustomerPoints, [IsPosCustomer] = @IsPosCustomer, [PosDiscountTypeID] = @PosDiscountTypeID, [PosDiscountReasonID] = @PosDiscountReasonID WHERE [fldCustomerID] = @fldCustomerID"
                ' Passing the transaction here is what lets the command run on a connection with a
                ' pending local transaction. SqlClient rejects the command if the transaction is
                ' missing or belongs to a different connection.
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
                    scCommand.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = strfldCustomerCode
                    scCommand.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = strfldCustomerName
                    If strfldCustomerAddress Is Nothing Then
                        scCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = strfldCustomerAddress
                    End If
                    If strfldCustomerCity Is Nothing Then
                        scCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = strfldCustomerCity
                    End If
                    If strfldCustomerState Is Nothing Then
                        scCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = strfldCustomerState
                    End If
                    If strfldCustomerPostcode Is Nothing Then
                        scCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = strfldCustomerPostcode
                    End If
                    If strfldCustomerTel Is Nothing Then
                        scCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = strfldCustomerTel
                    End If
                    If strfldCustomerFax Is Nothing Then
                        scCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = strfldCustomerFax
                    End If
                    If strfldCustomerEmail Is Nothing Then
                        scCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = strfldCustomerEmail
                    End If
                    If strfldCustomerWeb Is Nothing Then
                        scCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = strfldCustomerWeb
                    End If
                    If strfldCustomerABN Is Nothing Then
                        scCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = strfldCustomerABN
                    End If
                    If strfldCustomerContact1 Is Nothing Then
                        scCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = strfldCustomerContact1
                    End If
                    If strfldCustomerContact2 Is Nothing Then
                        scCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = strfldCustomerContact2
                    End If
                    If Not blnfldCustomerActive.HasValue Then
                        scCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = blnfldCustomerActive
                    End If
                    If Not lngfldCustomerPoints.HasValue Then
                        scCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = lngfldCustomerPoints
                    End If
                    If Not blnIsPosCustomer.HasValue Then
                        scCommand.Parameters.Add("@IsPosCustomer", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@IsPosCustomer", SqlDbType.Bit).Value = blnIsPosCustomer
                    End If
                    If Not lngPosDiscountTypeID.HasValue Then
                        scCommand.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PosDiscountTypeID", SqlDbType.BigInt).Value = lngPosDiscountTypeID
                    End If
                    If Not lngPosDiscountReasonID.HasValue Then
                        scCommand.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PosDiscountReasonID", SqlDbType.BigInt).Value = lngPosDiscountReasonID
                    End If
                    ' The update runs within the caller's transaction, so other work in the same
                    ' transaction sees the new values before commit.
                    scCommand.ExecuteNonQuery()
                End Using
                Return
            Catch exAbort As ThreadAbortException
                objTrace.Exception(exAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Errors are wrapped here without touching the transaction, so any rollback after
                ' a failure remains the caller's job.
                Throw New ApplicationException("clsDbCustomer.Update: Error updating record in table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

End Class
