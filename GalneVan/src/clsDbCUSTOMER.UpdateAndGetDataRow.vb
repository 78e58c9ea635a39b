' Reads and writes rows of the CUSTOMER table through SqlClient, returning the typed clsDtCUSTOMER
' table or clsDrCUSTOMER row. The Update overloads run one parameterized UPDATE keyed on
' fldCustomerID on a connection and transaction the caller has opened. They take values from
' arguments, from a row, or from SqlParameters whose names become the SET columns. The readers
' each open their own connection from g_strConnectionString, fill a new clsDtCUSTOMER through a
' SqlDataAdapter, and return the table or its first row. Every method passes failures to a
' TraceObject, rethrows thread aborts unchanged and wraps anything else in an
' ApplicationException.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbCUSTOMER


    ''' <summary>
    ''' Writes all fifteen non-key columns of the row whose fldCustomerID equals lngfldCustomerID,
    ''' using the caller's connection and transaction; it neither opens, commits nor closes either
    ''' of them. The count returned by ExecuteNonQuery is discarded, so an ID that matches no row
    ''' finishes without error and changes nothing.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldCustomerID As Long, ByVal strfldCustomerCode As String, ByVal strfldCustomerName As String, ByVal strfldCustomerAddress As String, ByVal strfldCustomerCity As String, ByVal strfldCustomerState As String, ByVal strfldCustomerPostcode As String, ByVal strfldCustomerTel As String, ByVal strfldCustomerFax As String, ByVal strfldCustomerEmail As String, ByVal strfldCustomerWeb As String, ByVal strfldCustomerABN As String, ByVal strfldCustomerContact1 As String, ByVal strfldCustomerContact2 As String, ByVal blnfldCustomerActive As System.Nullable(Of Boolean), ByVal lngfldCustomerPoints As System.Nullable(Of Long))
        Using objTrace As TraceObject = New TraceObject()
            Try

                Dim strSQL As String = "UPDATE [CUSTOMER] SET [fldCustomerCode] = @fldCustomerCode, [fldCustomerName] = @fldCustomerName, [fldCustomerAddress] = @fldCustomerAddress, [fldCustomerCity] = @fldCustomerCity, [fldCustomerState] = @fldCustomerState, [fldCustomerPostcode] = @fldCustomerPostcode, [fldCustomerTel] = @fldCustomerTel, [fldCustomerFax] = @fldCustomerFax, [fldCustomerEmail] = @fldCustomerEmail, [fldCustomerWeb] = @fldCustomerWeb, [fldCustomerABN] = @fldCustomerABN, [fldCustomerContact1] = @fldCustomerContact1, [fldCustomerContact2] = @fldCustomerContact2, [fldCustomerActive] = @fldCustomerActive, [fldCustomerPoints] = @fldCustomerPoints WHERE [fldCustomerID] = @fldCustomerID"
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    ' The five-second limit applies to the UPDATE itself; a timeout surfaces as a
                    ' SqlException and is wrapped by the general catch below like any other
                    ' failure.
                    scCommand.CommandTimeout = 5

                    ' Only the key, code and name are bound without a Nothing check, so callers
                    ' are expected to pass real values for them; each optional argument after them
                    ' is swapped for DBNull.Value when it is Nothing, so that column is set to SQL
                    ' NULL.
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
                    ' For the Nullable(Of Boolean), Is Nothing tests for no value; a present value
                    ' is bound as its plain Boolean, so True is stored as bit 1 and False as bit
                    ' 0.
                    If blnfldCustomerActive Is Nothing Then
                        scCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = blnfldCustomerActive
                    End If
                    ' Nothing clears the points column to NULL, while a value of 0 stores zero, so
                    ' the two stay distinguishable in the table.
                    If lngfldCustomerPoints Is Nothing Then
                        scCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = lngfldCustomerPoints
                    End If

                    scCommand.ExecuteNonQuery()

                End Using


            Catch ex As System.Threading.ThreadAbortException
                ' Caught ahead of the general handler so a thread abort is traced and rethrown as
                ' it is, keeping its stack, rather than being wrapped in an ApplicationException.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Wrapping keeps the original exception as InnerException while prefixing the
                ' method and table to the message, so a timeout reaches the caller as the Update
                ' prefix followed by the SqlException's own text.
                Throw New System.ApplicationException("clsDbCUSTOMER.Update: Error updating record in table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same UPDATE as the argument overload, but every value, the key included, is read from a
    ''' clsDrCUSTOMER by the FieldName column-name constants. No Nothing-to-DBNull swap happens
    ''' here; each column value is bound exactly as the row returns it.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDbCUSTOMER.clsDrCUSTOMER)
        Using objTrace As TraceObject = New TraceObject()
            Try

                Dim strSQL As String = "UPDATE [CUSTOMER] SET [fldCustomerCode] = @fldCustomerCode, [fldCustomerName] = @fldCustomerName, [fldCustomerAddress] = @fldCustomerAddress, [fldCustomerCity] = @fldCustomerCity, [fldCustomerState] = @fldCustomerState, [fldCustomerPostcode] = @fldCustomerPostcode, [fldCustomerTel] = @fldCustomerTel, [fldCustomerFax] = @fldCustomerFax, [fldCustomerEmail] = @fldCustomerEmail, [fldCustomerWeb] = @fldCustomerWeb, [fldCustomerABN] = @fldCustomerABN, [fldCustomerContact1] = @fldCustomerContact1, [fldCustomerContact2] = @fldCustomerContact2, [fldCustomerActive] = @fldCustomerActive, [fldCustomerPoints] = @fldCustomerPoints WHERE [fldCustomerID] = @fldCustomerID"
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    ' The key comes from the row as well, so the update targets the record that
                    ' row holds; changing fldCustomerID in the row changes which record is
                    ' written.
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
                    scCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = drRow(FieldNamefldCustomerActive)
                    scCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerPoints)

                    scCommand.ExecuteNonQuery()

                End Using


            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbCUSTOMER.Update: Error updating record in table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldCustomerID As Long, ByVal ParamArray aspParams() As SqlParameter)
        Using objTrace As TraceObject = New TraceObject()
            Try

                Dim lstUpdate As List(Of String) = New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    ' This check throws inside the Try, so its message reaches the caller wrapped
                    ' in the Update ApplicationException, with this exception kept as
                    ' InnerException.
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' TrimStart removes every leading '@', so a name such as '@@x' also maps
                        ' to column [x] while the placeholder keeps both signs.
                        lstUpdate.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                Dim strSQL As String = "UPDATE [CUSTOMER] SET " & String.Join(", ", lstUpdate.ToArray) & " WHERE [fldCustomerID] = @fldCustomerID"
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    ' The key is bound here, apart from aspParams, because the WHERE clause always
                    ' refers to @fldCustomerID whatever columns are being set.
                    scCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID

                    ' The caller's SqlParameter objects themselves join this command's collection,
                    ' so their declared types and values are used unchanged; SqlClient refuses a
                    ' parameter that is already held by another command's collection.
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()

                End Using


            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbCUSTOMER.Update: Error updating record in table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs an unfiltered SELECT of all sixteen columns and keeps only the first row read; with no
    ''' ORDER BY, which row comes first is left to the server. Returns Nothing when the table is
    ''' empty.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDbCUSTOMER.clsDrCUSTOMER
        Using objTrace As TraceObject = New TraceObject()
            Dim drRow As clsDbCUSTOMER.clsDrCUSTOMER = Nothing
            Try

                Dim strSQL As String = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER]"
                ' Unlike Update, the readers open a fresh connection from g_strConnectionString,
                ' so they run outside any transaction a caller holds.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5

                        Using daAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                            ' Fill loads every selected row into the typed table; the cast below
                            ' relies on that table producing clsDrCUSTOMER rows.
                            Using dtTable As clsDbCUSTOMER.clsDtCUSTOMER = New clsDbCUSTOMER.clsDtCUSTOMER()

                                daAdapter.Fill(dtTable)
                                If (dtTable.Rows.Count > 0) Then
                                    ' Rows(0) is the first row in the order the adapter read them
                                    ' from the result set.
                                    drRow = CType(dtTable.Rows(0), clsDbCUSTOMER.clsDrCUSTOMER)
                                End If

                            End Using

                        End Using

                    End Using

                    scConnection.Close()
                End Using


            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbCUSTOMER.GetDataRow: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try

            ' The Return sits after the Try, so it is reached only when nothing was thrown; drRow
            ' is still Nothing when no row was found.
            Return drRow
        End Using
    End Function

    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDbCUSTOMER.clsDrCUSTOMER
        Using objTrace As TraceObject = New TraceObject()
            Dim drRow As clsDbCUSTOMER.clsDrCUSTOMER = Nothing

            Try

                Dim strSQL As String

                Dim lstFilter As List(Of String) = New List(Of String)
                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER]"

                For Each spParam As SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Trim strips '@' from both ends of the name, not only the front as the
                        ' ParamArray Update does, so the column text is whatever lies between
                        ' them.
                        lstFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' The Count check keeps an empty parameter list from producing a bare ' WHERE '
                ' with nothing after it.
                If lstFilter.Count > 0 Then
                    ' Join here is the Visual Basic Strings.Join, taking the array first and the
                    ' separator second, with the same result as String.Join.
                    strSQL &= " WHERE " & Join(lstFilter.ToArray, " AND ")
                End If

                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        ' Parameters are attached after the SQL text is built and are matched by
                        ' name; comparing with '=' means a parameter holding DBNull matches no row
                        ' under the default ANSI_NULLS ON setting.
                        scCommand.Parameters.AddRange(aspParams)

                        Using daAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                            Using dtTable As clsDbCUSTOMER.clsDtCUSTOMER = New clsDbCUSTOMER.clsDtCUSTOMER()

                                daAdapter.Fill(dtTable)

                                If (dtTable.Rows.Count > 0) Then
                                    drRow = CType(dtTable.Rows(0), clsDbCUSTOMER.clsDrCUSTOMER)
                                End If

                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using


            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbCUSTOMER.GetDataRow: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try

            Return drRow
        End Using
    End Function

    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDbCUSTOMER.clsDrCUSTOMER
        Using objTrace As TraceObject = New TraceObject()
            Dim drRow As clsDbCUSTOMER.clsDrCUSTOMER = Nothing

            Try

                Dim strSQL As String

                Dim lstFilter As List(Of String) = New List(Of String)

                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER]"

                For Each spParam As SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ElseIf (TypeOf (spParam.Value) Is String) Then
                        lstFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstFilter.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstFilter.ToArray, " AND ")
                End If

                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddRange(aspParams)

                        Using daAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                            Using dtTable As clsDbCUSTOMER.clsDtCUSTOMER = New clsDbCUSTOMER.clsDtCUSTOMER()

                                daAdapter.Fill(dtTable)

                                If (dtTable.Rows.Count > 0) Then
                                    drRow = CType(dtTable.Rows(0), clsDbCUSTOMER.clsDrCUSTOMER)
                                End If

                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using


            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbCUSTOMER.GetDataRow: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try

            Return drRow
        End Using
    End Function

    ''' <summary>
    ''' Returns the first row whose fldCustomerID equals the argument, or Nothing when no row
    ''' matches.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal lngfldCustomerID As Long) As clsDbCUSTOMER.clsDrCUSTOMER
        Using objTrace As TraceObject = New TraceObject()
            Dim drRow As clsDbCUSTOMER.clsDrCUSTOMER = Nothing
            Try

                Dim strSQL As String = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER] WHERE [fldCustomerID] = @fldCustomerID"

                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        ' AddWithValue infers the parameter type from the Long, giving BigInt, the
                        ' same type the Update overloads declare for this key.
                        scCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)

                        Using daAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                            Using dtTable As clsDbCUSTOMER.clsDtCUSTOMER = New clsDbCUSTOMER.clsDtCUSTOMER()

                                daAdapter.Fill(dtTable)
                                If (dtTable.Rows.Count > 0) Then
                                    drRow = CType(dtTable.Rows(0), clsDbCUSTOMER.clsDrCUSTOMER)
                                End If

                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using


            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbCUSTOMER.GetDataRow: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try

            Return drRow
        End Using
    End Function

    ''' <summary>
    ''' Returns every CUSTOMER row in a new typed table; when CUSTOMER has no rows an empty table
    ''' comes back, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDbCUSTOMER.clsDtCUSTOMER
        Using objTrace As TraceObject = New TraceObject()
            Dim dtTable As clsDbCUSTOMER.clsDtCUSTOMER
            Try

                Dim strSQL As String = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER]"
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5

                        Using daAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                            ' The table is created inside the adapter block but is not disposed by
                            ' it, because ownership passes to the caller, who is responsible for
                            ' disposing it.
                            dtTable = New clsDbCUSTOMER.clsDtCUSTOMER()
                            daAdapter.Fill(dtTable)
                        End Using
                    End Using

                    scConnection.Close()
                End Using


            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbCUSTOMER.GetDataTable: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try

            ' dtTable is assigned only inside the Try and every failure leaves by a throw, so this
            ' line is reached only with a filled table.
            Return dtTable
        End Using
    End Function

    ''' <summary>
    ''' Same as GetDataTable but appends strOrderBy after ORDER BY; e.g. '[fldCustomerName] DESC'
    ''' returns customers by name from Z to A.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDbCUSTOMER.clsDtCUSTOMER
        Using objTrace As TraceObject = New TraceObject()
            Dim dtTable As clsDbCUSTOMER.clsDtCUSTOMER
            Try

                ' strOrderBy is concatenated straight into the SQL, so only a comma-separated list
                ' of column names, each plain or bracketed, optionally dotted and followed by ASC or
                ' DESC, is allowed. For example, "[fldCustomerName] DESC, [fldCustomerID]" passes,
                ' while "fldCustomerName -- x" fails.
                ' Nothing or an empty string also gets through, leaving ORDER BY with no
                ' expression, which the server rejects.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' Thrown inside the Try, so the caller receives it wrapped as the GetDataTable
                    ' ApplicationException, with this message after the prefix.
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If

                ' The validated text is appended as it is, because column names in an ORDER BY
                ' cannot be supplied as SqlParameter values.
                Dim strSQL As String = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] FROM [CUSTOMER] ORDER BY " & strOrderBy
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5

                        Using daAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                            dtTable = New clsDbCUSTOMER.clsDtCUSTOMER()
                            ' The DataTable keeps rows in the order Fill reads them, so the caller
                            ' sees the server's sort.
                            daAdapter.Fill(dtTable)
                        End Using
                    End Using

                    scConnection.Close()
                End Using


            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbCUSTOMER.GetDataTable: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try

            Return dtTable
        End Using
    End Function

End Class
