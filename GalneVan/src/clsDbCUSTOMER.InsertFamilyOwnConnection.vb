' Adds one row to the CUSTOMER table through a parameterised INSERT, in four variants that share
' the same column set. Two take each field as an argument and two take a clsDrCUSTOMER row whose
' fields are read through the FieldName constants. The variants without a key leave fldCustomerID
' out of the INSERT. They then run SELECT @@Identity on the same open connection to learn the
' generated key, and either return it or write it back into the row; the other two write the key
' the caller gives. Each call opens and closes its own connection from g_strConnectionString. Each
' call reports failures to a modPerformance.TraceObject before rethrowing.
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbCUSTOMER
#Region "Class Interface - CONSTANTs"
#End Region

#Region "Class Interface - Methods - Insert"
    ''' <summary>
    ''' Inserts a record into the CUSTOMER table
    '''   fldCustomerID
    '''   auto increment field - no value required 
    '''</summary>
    Friend Shared Function Insert(ByVal strfldCustomerCode As String, ByVal strfldCustomerName As String, ByVal strfldCustomerAddress As String, ByVal strfldCustomerCity As String, ByVal strfldCustomerState As String, ByVal strfldCustomerPostcode As String, ByVal strfldCustomerTel As String, ByVal strfldCustomerFax As String, ByVal strfldCustomerEmail As String, ByVal strfldCustomerWeb As String, ByVal strfldCustomerABN As String, ByVal strfldCustomerContact1 As String, ByVal strfldCustomerContact2 As String, ByVal blnfldCustomerActive As Boolean?, ByVal lngfldCustomerPoints As Long?) As Long
        ' The trace object spans the whole call and is disposed when this Using block ends,
        ' whether the insert succeeds or throws; the Catch blocks below report any exception to it
        ' first.
        Using objtrace = New modPerformance.TraceObject
            Try
                Dim strSQL As String

                ' fldCustomerID is left out so the database supplies the key. The column list and
                ' the VALUES list each name 15 items, and they must stay in the same order,
                ' because each column takes the value in the matching position.
                strSQL = "INSERT INTO [CUSTOMER] " & _
                         "([fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints]) " & _
                         "VALUES (@fldCustomerCode, @fldCustomerName, @fldCustomerAddress, @fldCustomerCity, @fldCustomerState, @fldCustomerPostcode, @fldCustomerTel, @fldCustomerFax, @fldCustomerEmail, @fldCustomerWeb, @fldCustomerABN, @fldCustomerContact1, @fldCustomerContact2, @fldCustomerActive, @fldCustomerPoints)"

                ' A fresh connection is opened for each call. Both the INSERT and the identity
                ' query below must run on it, because @@Identity only reports values generated in
                ' the current session.
                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using cmdToExecute As New SqlCommand(strSQL, sqlConn)
                        ' The command fails after 5 seconds; the timeout surfaces through the
                        ' general Catch as an ApplicationException.
                        cmdToExecute.CommandTimeout = 5
                        ' Code and Name are not checked for Nothing the way the optional fields
                        ' are, so callers are expected to supply them. SqlClient treats a
                        ' parameter whose Value is Nothing as not supplied, so the INSERT would
                        ' fail and come back wrapped.
                        cmdToExecute.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = strfldCustomerCode
                        cmdToExecute.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = strfldCustomerName
                        ' Nothing is mapped to DBNull.Value so the column stores SQL NULL; an
                        ' empty string is not Nothing and is stored as an empty string. For
                        ' example, Nothing gives NULL, while "" gives a zero-length value.
                        If strfldCustomerAddress Is Nothing Then
                            cmdToExecute.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = strfldCustomerAddress
                        End If
                        ' Each optional text field below follows the same pattern: Nothing becomes
                        ' DBNull.Value, and any other string, empty or not, is sent as VarChar
                        ' unchanged.
                        If strfldCustomerCity Is Nothing Then
                            cmdToExecute.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = strfldCustomerCity
                        End If
                        If strfldCustomerState Is Nothing Then
                            cmdToExecute.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = strfldCustomerState
                        End If
                        If strfldCustomerPostcode Is Nothing Then
                            cmdToExecute.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = strfldCustomerPostcode
                        End If
                        If strfldCustomerTel Is Nothing Then
                            cmdToExecute.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = strfldCustomerTel
                        End If
                        If strfldCustomerFax Is Nothing Then
                            cmdToExecute.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = strfldCustomerFax
                        End If
                        If strfldCustomerEmail Is Nothing Then
                            cmdToExecute.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = strfldCustomerEmail
                        End If
                        If strfldCustomerWeb Is Nothing Then
                            cmdToExecute.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = strfldCustomerWeb
                        End If
                        If strfldCustomerABN Is Nothing Then
                            cmdToExecute.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = strfldCustomerABN
                        End If
                        If strfldCustomerContact1 Is Nothing Then
                            cmdToExecute.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = strfldCustomerContact1
                        End If
                        If strfldCustomerContact2 Is Nothing Then
                            cmdToExecute.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = strfldCustomerContact2
                        End If
                        ' A nullable Boolean with no value becomes SQL NULL. Otherwise its value
                        ' is sent as a bit, so True is stored as 1 and False as 0.
                        If blnfldCustomerActive.HasValue = False Then
                            cmdToExecute.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = blnfldCustomerActive
                        End If
                        ' The points value travels as BigInt, matching the 64-bit Long. For
                        ' example, 250 is stored as 250 and an empty Long? as NULL; 0 counts as a
                        ' value and is stored as 0, not NULL.
                        If lngfldCustomerPoints.HasValue = False Then
                            cmdToExecute.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = lngfldCustomerPoints
                        End If
                        ' Runs the INSERT and ignores the affected-row count; a constraint or type
                        ' failure throws here and skips the identity query.
                        cmdToExecute.ExecuteNonQuery()
                    End Using

                    ' This runs only after the INSERT has succeeded, on the same connection. It
                    ' returns the last identity value generated in this session, which here is the
                    ' key of the row just added.
                    Using cmdToExecute As New SqlCommand("SELECT @@Identity", sqlConn)
                        cmdToExecute.CommandTimeout = 5
                        ' Assigning to the function name sets the return value. @@Identity comes
                        ' back as a numeric value, and CLng narrows it to Long; for example, a
                        ' returned 1042 becomes 1042L. A DBNull result would make CLng throw, and
                        ' that error is wrapped below.
                        Insert = CLng(cmdToExecute.ExecuteScalar)
                    End Using

                    ' Closes explicitly; the enclosing Using would also close the connection on
                    ' Dispose, including on the error path.
                    sqlConn.Close()
                End Using

                ' Leaves with the return value already set by the identity query above.
                Exit Function
            Catch eTA As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown with a bare Throw, so it reaches the
                ' caller unwrapped and with its stack intact.
                objtrace.Exception(eTA)
                Throw
            Catch ex As Exception
                ' Any other error is logged, then rethrown as an ApplicationException. Its message
                ' names the method and table and appends the original message; the original
                ' exception stays as the InnerException.
                objtrace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.Insert: Error inserting record to table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Inserts a record into the CUSTOMER table
    '''   fldCustomerID,
    '''   manual primary key entry - primary key values are required.
    ''' </summary>
    Friend Shared Sub Insert(ByVal lngfldCustomerID As Long, ByVal strfldCustomerCode As String, ByVal strfldCustomerName As String, ByVal strfldCustomerAddress As String, ByVal strfldCustomerCity As String, ByVal strfldCustomerState As String, ByVal strfldCustomerPostcode As String, ByVal strfldCustomerTel As String, ByVal strfldCustomerFax As String, ByVal strfldCustomerEmail As String, ByVal strfldCustomerWeb As String, ByVal strfldCustomerABN As String, ByVal strfldCustomerContact1 As String, ByVal strfldCustomerContact2 As String, ByVal blnfldCustomerActive As Boolean?, ByVal lngfldCustomerPoints As Long?)
        Using objtrace = New modPerformance.TraceObject
            Try
                Dim strSQL As String

                ' This variant writes fldCustomerID itself, so both lists have 16 entries, and the
                ' key column leads both lists.
                strSQL = "INSERT INTO [CUSTOMER] " & _
                         "([fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints]) " & _
                         "VALUES (@fldCustomerID, @fldCustomerCode, @fldCustomerName, @fldCustomerAddress, @fldCustomerCity, @fldCustomerState, @fldCustomerPostcode, @fldCustomerTel, @fldCustomerFax, @fldCustomerEmail, @fldCustomerWeb, @fldCustomerABN, @fldCustomerContact1, @fldCustomerContact2, @fldCustomerActive, @fldCustomerPoints)"

                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using cmdToExecute As New SqlCommand(strSQL, sqlConn)
                        cmdToExecute.CommandTimeout = 5
                        ' The key comes from a non-nullable Long, so it always has a value and
                        ' never needs the DBNull branch; for example, passing 5001 inserts a row
                        ' whose fldCustomerID is 5001.
                        cmdToExecute.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
                        cmdToExecute.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = strfldCustomerCode
                        cmdToExecute.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = strfldCustomerName
                        ' Optional fields use the same Nothing-to-DBNull mapping as the auto-key
                        ' Insert above, so both variants store identical values for identical
                        ' arguments.
                        If strfldCustomerAddress Is Nothing Then
                            cmdToExecute.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = strfldCustomerAddress
                        End If
                        If strfldCustomerCity Is Nothing Then
                            cmdToExecute.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = strfldCustomerCity
                        End If
                        If strfldCustomerState Is Nothing Then
                            cmdToExecute.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = strfldCustomerState
                        End If
                        If strfldCustomerPostcode Is Nothing Then
                            cmdToExecute.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = strfldCustomerPostcode
                        End If
                        If strfldCustomerTel Is Nothing Then
                            cmdToExecute.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = strfldCustomerTel
                        End If
                        If strfldCustomerFax Is Nothing Then
                            cmdToExecute.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = strfldCustomerFax
                        End If
                        If strfldCustomerEmail Is Nothing Then
                            cmdToExecute.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = strfldCustomerEmail
                        End If
                        If strfldCustomerWeb Is Nothing Then
                            cmdToExecute.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = strfldCustomerWeb
                        End If
                        If strfldCustomerABN Is Nothing Then
                            cmdToExecute.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = strfldCustomerABN
                        End If
                        If strfldCustomerContact1 Is Nothing Then
                            cmdToExecute.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = strfldCustomerContact1
                        End If
                        If strfldCustomerContact2 Is Nothing Then
                            cmdToExecute.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = strfldCustomerContact2
                        End If
                        If blnfldCustomerActive.HasValue = False Then
                            cmdToExecute.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = blnfldCustomerActive
                        End If
                        If lngfldCustomerPoints.HasValue = False Then
                            cmdToExecute.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            cmdToExecute.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = lngfldCustomerPoints
                        End If
                        ' No identity query follows, because the caller already knows the key it
                        ' supplied.
                        cmdToExecute.ExecuteNonQuery()
                    End Using

                    ' The connection is closed explicitly here as well; the Using block covers the
                    ' error path.
                    sqlConn.Close()
                End Using

                ' The Sub ends here on success; only the Catch blocks below continue on failure.
                Exit Sub
            Catch eTA As Threading.ThreadAbortException
                ' Thread aborts are logged and passed on unchanged, as in the auto-key Insert.
                objtrace.Exception(eTA)
                Throw
            Catch ex As Exception
                ' Other errors are wrapped with the same message prefix the auto-key Insert uses,
                ' keeping the original exception as the InnerException.
                objtrace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.Insert: Error inserting record to table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based counterpart of the auto-key Insert: the field values come from drRow and the
    ''' generated key is stored back into drRow rather than returned.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDbCUSTOMER.clsDrCUSTOMER)
        Using objtrace = New modPerformance.TraceObject
            Try
                Dim strSQL As String

                ' The column and VALUES lists match the auto-key Insert's statement, with
                ' fldCustomerID omitted so the database generates it.
                strSQL = "INSERT INTO [CUSTOMER] " & _
                         "([fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints]) " & _
                         "VALUES (@fldCustomerCode, @fldCustomerName, @fldCustomerAddress, @fldCustomerCity, @fldCustomerState, @fldCustomerPostcode, @fldCustomerTel, @fldCustomerFax, @fldCustomerEmail, @fldCustomerWeb, @fldCustomerABN, @fldCustomerContact1, @fldCustomerContact2, @fldCustomerActive, @fldCustomerPoints)"

                ' Uses one connection for both statements so the identity query sees the INSERT
                ' made in the same session.
                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()

                    Using cmdToExecute As New SqlCommand(strSQL, sqlConn)
                        cmdToExecute.CommandTimeout = 5
                        ' Values are copied from drRow unchanged, without the Nothing-to-DBNull
                        ' mapping that Insert performs. Whatever the row holds for an empty field
                        ' is what gets sent, so the row must already hold DBNull where NULL is
                        ' wanted.
                        cmdToExecute.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerCode)
                        cmdToExecute.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerName)
                        cmdToExecute.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerAddress)
                        cmdToExecute.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerCity)
                        cmdToExecute.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerState)
                        cmdToExecute.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerPostcode)
                        cmdToExecute.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerTel)
                        cmdToExecute.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerFax)
                        cmdToExecute.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerEmail)
                        cmdToExecute.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerWeb)
                        cmdToExecute.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerABN)
                        cmdToExecute.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerContact1)
                        cmdToExecute.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerContact2)
                        ' Active and Points are read from the row the same way and sent as Bit and
                        ' BigInt, so the row's values must be convertible to those types or the
                        ' command fails.
                        cmdToExecute.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = drRow(FieldNamefldCustomerActive)
                        cmdToExecute.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerPoints)
                        ' If the INSERT throws, the identity query never runs and drRow's key
                        ' field is left as it was.
                        cmdToExecute.ExecuteNonQuery()
                    End Using

                    ' Fetches the key generated by the INSERT just run, on the same session.
                    Using cmdToExecute As New SqlCommand("SELECT @@Identity", sqlConn)
                        cmdToExecute.CommandTimeout = 5
                        ' The scalar is stored into the row without CLng, so the ID field receives
                        ' the raw numeric object from the query. For example, after inserting a
                        ' row that gets key 1042, drRow's ID field holds 1042, and callers can
                        ' read the new key from the row they passed in.
                        drRow(FieldNamefldCustomerID) = cmdToExecute.ExecuteScalar
                    End Using

                    ' Explicit close; disposal by the Using block would also close it.
                    sqlConn.Close()
                End Using

                Exit Sub
            Catch eTA As Threading.ThreadAbortException
                ' Thread aborts are logged and rethrown without wrapping.
                objtrace.Exception(eTA)
                Throw
            Catch ex As Exception
                objtrace.Exception(ex)
                ' Wrapped errors from this method name InsertAutoKeys in their message and keep
                ' the original exception as the InnerException.
                Throw New ApplicationException("clsDbCUSTOMER.InsertAutoKeys: Error inserting record to table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based counterpart of the manual-key Insert: the key and every other field are read from
    ''' drRow, and nothing is written back.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDbCUSTOMER.clsDrCUSTOMER)
        Using objtrace = New modPerformance.TraceObject
            Try
                Dim strSQL As String

                ' Includes fldCustomerID in both lists, 16 entries each, so the key is taken from
                ' the row instead of generated.
                strSQL = "INSERT INTO [CUSTOMER] " & _
                         "([fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints]) " & _
                         "VALUES (@fldCustomerID, @fldCustomerCode, @fldCustomerName, @fldCustomerAddress, @fldCustomerCity, @fldCustomerState, @fldCustomerPostcode, @fldCustomerTel, @fldCustomerFax, @fldCustomerEmail, @fldCustomerWeb, @fldCustomerABN, @fldCustomerContact1, @fldCustomerContact2, @fldCustomerActive, @fldCustomerPoints)"

                ' Only one statement runs on this connection, since there is no generated key to
                ' fetch afterwards.
                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()

                    Using cmdToExecute As New SqlCommand(strSQL, sqlConn)
                        cmdToExecute.CommandTimeout = 5
                        ' The key is read from the row and sent as BigInt; like the other fields,
                        ' it is passed through unchanged, so the row must already hold the
                        ' intended key.
                        cmdToExecute.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerID)
                        cmdToExecute.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerCode)
                        cmdToExecute.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerName)
                        cmdToExecute.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerAddress)
                        cmdToExecute.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerCity)
                        cmdToExecute.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerState)
                        cmdToExecute.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerPostcode)
                        cmdToExecute.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerTel)
                        cmdToExecute.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerFax)
                        cmdToExecute.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerEmail)
                        cmdToExecute.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerWeb)
                        cmdToExecute.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerABN)
                        cmdToExecute.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerContact1)
                        cmdToExecute.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerContact2)
                        cmdToExecute.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = drRow(FieldNamefldCustomerActive)
                        cmdToExecute.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerPoints)
                        ' Only this INSERT runs; drRow is not modified by this method.
                        cmdToExecute.ExecuteNonQuery()
                    End Using

                    ' Explicit close; the Using block still disposes the connection if an error
                    ' skips this line.
                    sqlConn.Close()
                End Using

                Exit Sub
            Catch eTA As Threading.ThreadAbortException
                ' Thread aborts are logged and passed through unchanged.
                objtrace.Exception(eTA)
                Throw
            Catch ex As Exception
                ' Other errors are logged and then wrapped in an ApplicationException that carries
                ' the original message and keeps the original as the InnerException.
                objtrace.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.Insert: Error inserting record to table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

End Class
