' Reads and deletes rows of the Payments table in SQL Server, and filters rows of an
' already-loaded typed Payments table in memory. Deletes and lookups come in up to three forms:
' one opens and closes its own connection from g_strConnectionString, one runs on a connection the
' caller supplies, and one also joins the caller's transaction. The Param factories build
' SqlParameters named "@" plus a column name. The list-based Delete and Lookup methods parse those
' names back into column criteria. Every method that queries or filters runs inside a TraceObject
' and rethrows failures as an ApplicationException naming the method, except ThreadAbortException,
' which keeps its type.
Imports System.Data.SqlClient
Imports System.Threading
Imports GalneVan.clsDbPayments
Imports System.Collections.Generic

Partial Public NotInheritable Class clsDbPayments

#Region " Fields "

#End Region

#Region " Shared Methods "

    ''' <summary>
    ''' Loads the row with this ID into the DataSet table named "Payments", which
    ''' SqlDataAdapter.Fill creates if the set lacks it; an unknown ID adds no row. It runs on the
    ''' caller's connection and transaction, and stTransaction must be the transaction pending on
    ''' that connection, if any. If the connection is closed, Fill opens it and closes it again
    ''' afterwards.
    ''' </summary>
    Friend Shared Sub Fill(
            ByVal dsDataSet As System.Data.DataSet,
            ByVal scConnection As System.Data.SqlClient.SqlConnection,
            ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
            ByVal lngfldPaymentID As Int64)
        ' The Using block disposes the TraceObject on every exit path, including the rethrows in
        ' both Catch blocks.
        Using toMethod As New TraceObject()

            Try

                Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments] WHERE [fldPaymentID] = @fldPaymentID"
                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' CommandTimeout is in seconds; the GetPaymentID and GetPaymentsDictionary
                    ' commands leave it at SqlClient's default.
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using sdaAdapter As New SqlDataAdapter(cmCommand)
                        sdaAdapter.Fill(dsDataSet, "Payments")
                    End Using
                End Using

            Catch ex As ThreadAbortException
                ' ThreadAbortException is caught on its own so that it is rethrown with its own
                ' type, instead of being wrapped by the general handler below.
                toMethod.Exception(ex)
                Throw
            Catch ex As Exception
                toMethod.Exception(ex)
                ' Wrapping keeps the original as InnerException and prefixes its message, so
                ' callers get one exception type for any failure here, SqlException and timeouts
                ' included.
                Throw New ApplicationException("clsDbPayments.Fill: Error retrieving data from table ""Payments"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Removes the row with this ID on a connection of its own that is opened here and closed
    ''' before returning. Because that connection is separate, the delete cannot join a transaction
    ''' the caller holds; the overloads taking a connection and transaction cover that case.
    ''' </summary>
    Friend Shared Sub Delete(ByVal lngfldPaymentID As Int64)
        Using toMethod As New TraceObject()

            Try

                Dim strSQL As String = "DELETE FROM [Payments] WHERE [fldPaymentID] = @fldPaymentID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmCommand As New SqlCommand(strSQL, scConnection)
                        cmCommand.CommandTimeout = 60
                        cmCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                        ' The affected-row count from ExecuteNonQuery is not used, so an ID with
                        ' no row deletes nothing and raises no error.
                        cmCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As ThreadAbortException
                toMethod.Exception(ex)
                Throw
            Catch ex As Exception
                toMethod.Exception(ex)
                Throw New ApplicationException("clsDbPayments.Delete: Error deleting data from table ""Payments"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Deletes every row that matches all the given parameters, joined with AND, on its own
    ''' connection. Each parameter name must start with "@", and the text after it is used as the
    ''' column name, which is the form the Param factories produce. With no parameters the statement
    ''' gets no WHERE clause and deletes every row in Payments.
    ''' </summary>
    Friend Shared Sub Delete(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        Using toMethod As New TraceObject()

            Try

                Dim spParam As SqlParameter
                Dim aCriteria As New List(Of String)
                Dim strSQL As String = "DELETE FROM [Payments]"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    For Each spParam In aspParams
                        ' This exception is raised inside the Try, so the handler below wraps it
                        ' in a second ApplicationException.
                        If Not spParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        End If
                        ' For "@fldPaymentActive" this adds "[fldPaymentActive] =
                        ' @fldPaymentActive"; Trim strips "@" from both ends of the name.
                        aCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    Next
                    If aCriteria.Count > 0 Then
                        ' Parameters from ParamfldPaymentActive and
                        ' ParamfldPaymentIncludeInTakings give DELETE FROM [Payments] WHERE
                        ' [fldPaymentActive] = @fldPaymentActive AND [fldPaymentIncludeInTakings]
                        ' = @fldPaymentIncludeInTakings.
                        strSQL &= " WHERE " & Join(aCriteria.ToArray(), " AND ")
                    End If
                    Using cmCommand As New SqlCommand(strSQL, scConnection)
                        cmCommand.CommandTimeout = 60
                        ' The caller's SqlParameter objects are attached to the command. A
                        ' SqlParameter can belong to only one parameter collection, so each call
                        ' needs freshly built parameters. Criteria always use =, so a value from a
                        ' LikeParam factory is compared as plain text, brackets and % included.
                        cmCommand.Parameters.AddRange(aspParams)
                        cmCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As ThreadAbortException
                toMethod.Exception(ex)
                Throw
            Catch ex As Exception
                toMethod.Exception(ex)
                Throw New ApplicationException("clsDbPayments.Delete: Error deleting data from table ""Payments"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Deletes the row with this ID on a connection the caller has already opened and still owns;
    ''' it is neither opened nor closed here. The command has no transaction, so SqlClient rejects
    ''' it while a local transaction is pending on that connection; use the overload that takes
    ''' stTransaction then.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal lngfldPaymentID As Int64)
        Using toMethod As New TraceObject()

            Try

                Dim strSQL As String = "DELETE FROM [Payments] WHERE [fldPaymentID] = @fldPaymentID"
                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    cmCommand.ExecuteNonQuery()
                End Using

            Catch ex As ThreadAbortException
                toMethod.Exception(ex)
                Throw
            Catch ex As Exception
                toMethod.Exception(ex)
                Throw New ApplicationException("clsDbPayments.Delete: Error deleting data from table ""Payments"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' List-based delete on the caller's open connection. It keeps the same "@" naming rule, the
    ''' same AND joining and the same delete-everything result for an empty list as the overload
    ''' that opens its own connection.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        Using toMethod As New TraceObject()

            Try

                Dim spParam As SqlParameter
                Dim aCriteria As New List(Of String)
                Dim strSQL As String = "DELETE FROM [Payments]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If aCriteria.Count > 0 Then
                    strSQL &= " WHERE " & Join(aCriteria.ToArray(), " AND ")
                End If
                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    cmCommand.ExecuteNonQuery()
                End Using

            Catch ex As ThreadAbortException
                toMethod.Exception(ex)
                Throw
            Catch ex As Exception
                toMethod.Exception(ex)
                Throw New ApplicationException("clsDbPayments.Delete: Error deleting data from table ""Payments"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Deletes the row with this ID inside the caller's transaction, so the delete is undone if the
    ''' caller rolls back; stTransaction must belong to scConnection.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldPaymentID As Int64)
        Using toMethod As New TraceObject()

            Try

                Dim strSQL As String = "DELETE FROM [Payments] WHERE [fldPaymentID] = @fldPaymentID"
                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    cmCommand.ExecuteNonQuery()
                End Using

            Catch ex As ThreadAbortException
                toMethod.Exception(ex)
                Throw
            Catch ex As Exception
                toMethod.Exception(ex)
                Throw New ApplicationException("clsDbPayments.Delete: Error deleting data from table ""Payments"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' List-based delete inside the caller's transaction. It works like the overload that opens its
    ''' own connection, including deleting all rows when no parameters are given.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        Using toMethod As New TraceObject()

            Try

                Dim spParam As SqlParameter
                Dim aCriteria As New List(Of String)
                Dim strSQL As String = "DELETE FROM [Payments]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If aCriteria.Count > 0 Then
                    strSQL &= " WHERE " & Join(aCriteria.ToArray(), " AND ")
                End If
                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    cmCommand.ExecuteNonQuery()
                End Using

            Catch ex As ThreadAbortException
                toMethod.Exception(ex)
                Throw
            Catch ex As Exception
                toMethod.Exception(ex)
                Throw New ApplicationException("clsDbPayments.Delete: Error deleting data from table ""Payments"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Finds the first matching row of a typed Payments table that is already in memory, without
    ''' touching the database. Each parameter becomes a filter term "column = literal", quoted or
    ''' delimited by the value's type, and the terms are joined with AND for dtTable.Select. Returns
    ''' Nothing when no row matches. With no parameters the filter is empty, Select returns all
    ''' rows, and the first of them comes back.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtPayments, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDrPayments
        Using toMethod As New TraceObject()
            Dim lsFilterSegments As New List(Of String)
            Try
                Dim spParameter As System.Data.SqlClient.SqlParameter
                For Each spParameter In aspParams
                    If Not (spParameter.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName())
                    End If
                    ' String is tested before the numeric case, so the text "123" becomes a quoted
                    ' '123' and not a bare number. Single quotes are doubled, so "Card's" is
                    ' filtered as 'Card''s'.
                    If TypeOf (spParameter.Value) Is String Then
                        lsFilterSegments.Add(spParameter.ParameterName.Substring(1) & " = '" & CStr(spParameter.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf (spParameter.Value) Is Boolean Then
                        ' CStr gives True or False, which the DataTable filter syntax reads as
                        ' boolean literals.
                        lsFilterSegments.Add(spParameter.ParameterName.Substring(1) & " = " & CStr(CBool(spParameter.Value)))
                    ElseIf TypeOf (spParameter.Value) Is Date Then
                        ' Dates go between # in invariant month/day/year order with seven fraction
                        ' digits, the layout the DataTable expression parser reads. This keeps the
                        ' filter independent of the current culture.
                        lsFilterSegments.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParameter.ParameterName().Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParameter.Value))
                    ElseIf IsNumeric(spParameter.Value) Then
                        ' Numbers use the invariant culture, so 1.5 is written as 1.5 and never
                        ' with a local decimal comma.
                        lsFilterSegments.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spParameter.ParameterName().Substring(1) & " = {0}", spParameter.Value))
                    ElseIf TypeOf (spParameter.Value) Is System.Guid Then
                        ' A Guid is compared as its quoted string form.
                        lsFilterSegments.Add(spParameter.ParameterName.Substring(1) & " = '" & spParameter.Value.ToString() & "'")
                    Else
                        ' A value of any other type, DBNull included, ends here. A Nothing value
                        ' fails at GetType instead, and the handler below wraps either case in an
                        ' ApplicationException.
                        Throw New ApplicationException("Cannot select by data type '" & spParameter.Value.GetType().ToString() & "' on field [" & spParameter.ParameterName().Substring(1) & "]")
                    End If
                Next
                ' A typical joined filter is fldPaymentActive = True AND fldPaymentDescription =
                ' 'Cash'.
                Dim adrFound() As clsDbPayments.clsDrPayments = CType(dtTable.Select(String.Join(" AND ", lsFilterSegments.ToArray())), clsDrPayments())
                If adrFound Is Nothing OrElse adrFound.Length = 0 Then
                    Return Nothing
                Else
                    Return adrFound(0)
                End If
            Catch ex As ThreadAbortException
                ' Unlike the database methods, this handler rethrows an abort without passing it
                ' to the trace object.
                Throw
            Catch ex As Exception
                toMethod.Exception(ex)
                Throw New ApplicationException("clsDbPayments.LookupDataRowFromTable: Error filtering data in table ""Payments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds the same filter as LookupDataRowFromTable, but copies every matching row into a new
    ''' clsDtPayments with ImportRow. Edits to the returned rows therefore do not reach dtTable. No
    ''' match yields an empty table, never Nothing, and an empty parameter list copies the whole
    ''' table.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtPayments, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtPayments
        Using toMethod As New TraceObject()
            Dim lsFilterSegments As New List(Of String)
            Try
                Dim spParameter As System.Data.SqlClient.SqlParameter
                Dim drCurrent As clsDrPayments
                Dim dtReturn As New clsDtPayments()
                For Each spParameter In aspParams
                    If Not (spParameter.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName())
                    End If
                    If TypeOf (spParameter.Value) Is String Then
                        lsFilterSegments.Add(spParameter.ParameterName.Substring(1) & " = '" & CStr(spParameter.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf (spParameter.Value) Is Boolean Then
                        lsFilterSegments.Add(spParameter.ParameterName.Substring(1) & " = " & CStr(CBool(spParameter.Value)))
                    ElseIf TypeOf (spParameter.Value) Is Date Then
                        lsFilterSegments.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParameter.ParameterName().Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParameter.Value))
                    ElseIf IsNumeric(spParameter.Value) Then
                        lsFilterSegments.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spParameter.ParameterName().Substring(1) & " = {0}", spParameter.Value))
                    ElseIf TypeOf (spParameter.Value) Is System.Guid Then
                        lsFilterSegments.Add(spParameter.ParameterName.Substring(1) & " = '" & spParameter.Value.ToString() & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & spParameter.Value.GetType().ToString() & "' on field [" & spParameter.ParameterName().Substring(1) & "]")
                    End If
                Next
                Dim adrFound() As clsDbPayments.clsDrPayments = CType(dtTable.Select(String.Join(" AND ", lsFilterSegments.ToArray())), clsDrPayments())
                If Not adrFound Is Nothing Then
                    For Each drCurrent In adrFound
                        ' ImportRow keeps each row's RowState and original values, so a copy of an
                        ' unsaved edit still shows as Modified.
                        dtReturn.ImportRow(drCurrent)
                    Next
                End If
                Return dtReturn
            Catch ex As ThreadAbortException
                Throw
            Catch ex As Exception
                toMethod.Exception(ex)
                Throw New ApplicationException("clsDbPayments.LookupDataTableFromTable: Error filtering data in table ""Payments"": " & ex.Message, ex)
            End Try
        End Using

    End Function

#End Region

#Region " Parameter Constructors "

    ''' <summary>
    ''' Each Param factory names its parameter "@" plus the column, which is the form the list-based
    ''' Delete and Lookup methods parse back into column names. Each one also sets the SqlDbType
    ''' explicitly; Int64 maps to BigInt.
    ''' </summary>
    Friend Shared Function ParamfldPaymentID(ByVal lngfldPaymentID As Int64) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@fldPaymentID", .SqlDbType = SqlDbType.BigInt, .Value = lngfldPaymentID}
    End Function

    ''' <summary>
    ''' VarChar with no Size set, so SqlClient sizes it from the value. A Nothing argument leaves
    ''' Value as Nothing and is not turned into DBNull, unlike ParamfldPaymentProcess.
    ''' </summary>
    Friend Shared Function ParamfldPaymentDescription(ByVal strfldPaymentDescription As String) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@fldPaymentDescription", .SqlDbType = SqlDbType.VarChar, .Value = strfldPaymentDescription}
    End Function

    Friend Shared Function LikeParamfldPaymentDescription(ByVal strfldPaymentDescription As String) As SqlParameter
        ' This wraps the text for a contains-match with LIKE. [, % and _ are bracketed so they
        ' match literally: "50%" becomes "%50[%]%". A Nothing argument throws at Replace.
        Return New SqlParameter() With {.ParameterName = "@fldPaymentDescription", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldPaymentDescription.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ''' <summary>
    ''' Boolean maps to Bit, so True is sent as 1.
    ''' </summary>
    Friend Shared Function ParamfldPaymentActive(ByVal blnfldPaymentActive As Boolean) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@fldPaymentActive", .SqlDbType = SqlDbType.Bit, .Value = blnfldPaymentActive}
    End Function

    ''' <summary>
    ''' Nothing is replaced by DBNull.Value because SqlClient treats a parameter whose Value is
    ''' Nothing as not supplied, while DBNull.Value sends SQL NULL.
    ''' </summary>
    Friend Shared Function ParamfldPaymentProcess(ByVal strfldPaymentProcess As String) As SqlParameter
        Dim spReturn As New SqlParameter()
        With spReturn
            .ParameterName = "@fldPaymentProcess"
            .SqlDbType = SqlDbType.VarChar
            If strfldPaymentProcess Is Nothing Then
                .Value = System.DBNull.Value
            Else
                .Value = strfldPaymentProcess
            End If
        End With
        Return spReturn
    End Function

    ''' <summary>
    ''' Same bracket escaping and surrounding % as LikeParamfldPaymentDescription, and it likewise
    ''' throws on Nothing. It shares its name with ParamfldPaymentProcess, so a command can hold
    ''' only one of the two.
    ''' </summary>
    Friend Shared Function LikeParamfldPaymentProcess(ByVal strfldPaymentProcess As String) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@fldPaymentProcess", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldPaymentProcess.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ''' <summary>
    ''' Bit parameter built the same way as ParamfldPaymentActive.
    ''' </summary>
    Friend Shared Function ParamfldPaymentIncludeInTakings(ByVal blnfldPaymentIncludeInTakings As Boolean) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@fldPaymentIncludeInTakings", .SqlDbType = SqlDbType.Bit, .Value = blnfldPaymentIncludeInTakings}
    End Function

#End Region

    ''' <summary>
    ''' Returns the ID of an active payment whose description equals strPayment ignoring letter
    ''' case, or -1 when none does. UPPER on both sides makes "cash" match "Cash" whatever the
    ''' column's collation. If several active rows match, ExecuteScalar returns the ID from the
    ''' first row the server yields, and no ORDER BY fixes which one that is.
    ''' </summary>
    Friend Shared Function GetPaymentID(strPayment As String) As Long
        Using tmr = New TraceObject
            Try
                Using scon As New SqlConnection(g_strConnectionString)
                    scon.Open()
                    Dim strSQL = "SELECT [fldPaymentID] FROM [Payments] WHERE [fldPaymentActive] = 1 AND UPPER([fldPaymentDescription]) = UPPER(@fldPaymentDescription)"
                    Dim lngPaymentID = -1L
                    Using scmV = New SqlCommand(strSQL, scon)
                        scmV.Parameters.AddWithValue("@fldPaymentDescription", strPayment)
                        Dim res = scmV.ExecuteScalar
                        ' ExecuteScalar gives Nothing when no row is found and DBNull when the
                        ' column is NULL; both cases leave the -1 default.
                        If res IsNot Nothing AndAlso Not TypeOf res Is DBNull Then
                            lngPaymentID = CLng(res)
                        End If
                    End Using
                    scon.Close()
                    Return lngPaymentID
                End Using
            Catch ex As ThreadAbortException
                tmr.Exception(ex)
                Throw
            Catch ex As Exception
                tmr.Exception(ex)
                Throw New ApplicationException("clsDbPayments.GetPaymentID: Error retrieving data from table ""Payments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same case-insensitive lookup of active payments, run on the caller's connection, which is
    ''' left open; the command carries no transaction.
    ''' </summary>
    Friend Shared Function GetPaymentID(strPayment As String, scConnection As SqlConnection) As Long
        Using tmr = New TraceObject
            Try
                Dim strSQL = "SELECT [fldPaymentID] FROM [Payments] WHERE [fldPaymentActive] = 1 AND UPPER([fldPaymentDescription]) = UPPER(@fldPaymentDescription)"
                Dim lngPaymentID = -1L
                Using scmV = New SqlCommand(strSQL, scConnection)
                    scmV.Parameters.AddWithValue("@fldPaymentDescription", strPayment)
                    Dim res = scmV.ExecuteScalar
                    If res IsNot Nothing AndAlso Not TypeOf res Is DBNull Then
                        lngPaymentID = CLng(res)
                    End If
                End Using
                Return lngPaymentID
            Catch ex As ThreadAbortException
                tmr.Exception(ex)
                Throw
            Catch ex As Exception
                tmr.Exception(ex)
                Throw New ApplicationException("clsDbPayments.GetPaymentID: Error retrieving data from table ""Payments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Maps payment IDs to their descriptions; by default inactive payments are included, and
    ''' passing False keeps only active ones. Rows are loaded into a temporary DataTable over a
    ''' short-lived connection and copied into a new Dictionary, so the result holds no link to the
    ''' database.
    ''' </summary>
    Friend Shared Function GetPaymentsDictionary(Optional blnIncludeInactive As Boolean = True) As Dictionary(Of Long, String)
        Using tmr = New TraceObject
            Dim retDict As New Dictionary(Of Long, String)
            Try
                Dim strSQL As String
                If blnIncludeInactive Then
                    strSQL = "SELECT [fldPaymentID], [fldPaymentDescription] FROM [Payments]"
                Else
                    strSQL = "SELECT [fldPaymentID], [fldPaymentDescription] FROM [Payments] WHERE [fldPaymentActive] = 1"
                End If
                Using dtRes = New DataTable("Payments")
                    Using scon As New SqlConnection(g_strConnectionString)
                        scon.Open()
                        Using scm As New SqlCommand(strSQL, scon)
                            Using sda As New SqlDataAdapter(scm)
                                sda.Fill(dtRes)
                            End Using
                        End Using
                        scon.Close()
                    End Using

                    For Each row As DataRow In dtRes.Rows
                        ' Dictionary.Add throws on a repeated ID and CStr throws on a NULL
                        ' description; the handler below wraps either one.
                        retDict.Add(CLng(row.Item(FieldNamefldPaymentID)), CStr(row.Item(FieldNamefldPaymentDescription)))
                    Next
                End Using
                Return retDict
            Catch ex As ThreadAbortException
                tmr.Exception(ex)
                Throw
            Catch ex As Exception
                tmr.Exception(ex)
                Throw New ApplicationException("clsDbPayments.GetPaymentsDictionary: Error retrieving data from table ""Payments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds the same ID-to-description map on the caller's connection. If that connection is
    ''' closed, SqlDataAdapter.Fill opens it and closes it again; otherwise it is left open.
    ''' </summary>
    Friend Shared Function GetPaymentsDictionary(scConnection As SqlConnection, Optional blnIncludeInactive As Boolean = True) As Dictionary(Of Long, String)
        Using tmr = New TraceObject
            Dim retDict As New Dictionary(Of Long, String)
            Try
                Dim strSQL As String
                If blnIncludeInactive Then
                    strSQL = "SELECT [fldPaymentID], [fldPaymentDescription] FROM [Payments]"
                Else
                    strSQL = "SELECT [fldPaymentID], [fldPaymentDescription] FROM [Payments] WHERE [fldPaymentActive] = 1"
                End If
                Using dtRes = New DataTable("Payments")
                    Using scm As New SqlCommand(strSQL, scConnection)
                        Using sda As New SqlDataAdapter(scm)
                            sda.Fill(dtRes)
                        End Using
                    End Using

                    For Each row As DataRow In dtRes.Rows
                        retDict.Add(CLng(row.Item(FieldNamefldPaymentID)), CStr(row.Item(FieldNamefldPaymentDescription)))
                    Next
                End Using
                Return retDict
            Catch ex As ThreadAbortException
                tmr.Exception(ex)
                Throw
            Catch ex As Exception
                tmr.Exception(ex)
                Throw New ApplicationException("clsDbPayments.GetPaymentsDictionary: Error retrieving data from table ""Payments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

End Class
