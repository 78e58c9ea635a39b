' Writes rows of the ProductCategory table to SQL Server through parameterized SqlClient commands.
' Values come either from a clsDrProductCategory row or from individual typed arguments. Each
' insert has an auto-key form, which leaves fldProductCategoryID to the database and reads the
' generated value back with SELECT @@Identity, and a manual-key form, which sends the caller's ID.
' Inserts run on a connection the caller supplies and has already opened, and some overloads also
' enlist a caller's transaction; Update instead opens and closes its own connection from
' g_strConnectionString. Every method traces a failure and rethrows it, wrapping all but thread
' aborts in an ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductCategory


#Region "Constant Declarations"

    'Field name constants

#End Region


#Region "Insert Method"

    ''' <summary>
    ''' Inserts the row's nine non-key columns without a transaction, then copies the
    ''' database-generated key back into the row's fldProductCategoryID field, so drRow describes
    ''' the saved record afterwards. scConnection must already be open, since nothing here opens it.
    ''' If the connection has a pending transaction, use the overload that takes stTransaction,
    ''' because SqlClient rejects a command on such a connection unless its Transaction is set.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlClient.SqlConnection,
                                  ByVal drRow As clsDrProductCategory)

        ' objTrace lives for the whole call so both catch blocks below can report to it, and the
        ' Using disposes it whether the method returns or throws.
        Using objTrace As New TraceObject()
            Try
                Dim strQuery As String
                ' The column list leaves out fldProductCategoryID so the database assigns it; the
                ' VALUES placeholders must stay in the same order as the columns, while the
                ' Parameters below are matched by name.
                strQuery = "INSERT INTO [ProductCategory] ([fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup]) " & _
                           "VALUES (@fldProductCategoryDescription, @fldProductCategoryActive, @ProductCategoryForeColor, @ProductCategoryBackColor, @ProductCategorySortOrder, @ProductCategoryDescription, @ProductID, @ProductCategoryActive, @fldProductCategoryGroup)"
                ' No transaction is given, so the insert commits on its own as soon as it
                ' finishes.
                Using scCommand As New SqlClient.SqlCommand(strQuery, scConnection)
                    ' Sixty seconds per command; the identity query below gets its own equal
                    ' limit.
                    scCommand.CommandTimeout = 60
                    ' Row values go into the parameters exactly as the row's indexer returns them,
                    ' with none of the Nothing-to-DBNull mapping used by the typed Insert
                    ' overloads. A Nothing here would leave the parameter unsupplied and make the
                    ' insert fail, so the row must hand back DBNull.Value for an empty column.
                    scCommand.Parameters.Add("@fldProductCategoryDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCategoryDescription)
                    scCommand.Parameters.Add("@fldProductCategoryActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductCategoryActive)
                    scCommand.Parameters.Add("@ProductCategoryForeColor", SqlDbType.Char).Value = drRow(FieldNameProductCategoryForeColor)
                    scCommand.Parameters.Add("@ProductCategoryBackColor", SqlDbType.Char).Value = drRow(FieldNameProductCategoryBackColor)
                    scCommand.Parameters.Add("@ProductCategorySortOrder", SqlDbType.Int).Value = drRow(FieldNameProductCategorySortOrder)
                    scCommand.Parameters.Add("@ProductCategoryDescription", SqlDbType.NVarChar).Value = drRow(FieldNameProductCategoryDescription)
                    scCommand.Parameters.Add("@ProductID", SqlDbType.Decimal).Value = drRow(FieldNameProductID)
                    scCommand.Parameters.Add("@ProductCategoryActive", SqlDbType.Bit).Value = drRow(FieldNameProductCategoryActive)
                    scCommand.Parameters.Add("@fldProductCategoryGroup", SqlDbType.Int).Value = drRow(FieldNamefldProductCategoryGroup)

                    ' The insert must complete before the identity query runs, or there is no new
                    ' key to read.
                    scCommand.ExecuteNonQuery()
                End Using

                'Get the identity value for an autogenerating primary key field
                Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
                    scCommand.CommandTimeout = 60
                    ' @@Identity is the last identity value created on this connection, so this
                    ' query must run on the same scConnection straight after the insert. It comes
                    ' back as a Decimal, for example 42D for a new key of 42, and is stored into
                    ' the row without conversion.
                    drRow(FieldNamefldProductCategoryID) = scCommand.ExecuteScalar()
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                ' ThreadAbortException is caught before the general handler so it is traced and
                ' rethrown unchanged rather than wrapped; swapping the two catch blocks would
                ' route it into the wrapping below.
                objTrace.Exception(exThread)
                Throw
            Catch exApp As Exception
                objTrace.Exception(exApp)
                ' Wrapping keeps the original exception as InnerException and puts the method name
                ' and table in front of its message, so a SqlClient timeout reads as this prefix
                ' followed by the SqlClient text.
                Throw New ApplicationException("clsDbProductCategory.InsertAutoKeys: Error inserting record to table ""ProductCategory"": " + exApp.Message, exApp)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Inserts all ten columns, including a fldProductCategoryID taken from the row, so the caller
    ''' owns the key and nothing is read back afterwards. A key the table refuses surfaces to the
    ''' caller as the wrapped ApplicationException below.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlClient.SqlConnection,
                                  ByVal drRow As clsDrProductCategory)

        Using objTrace As New TraceObject()
            Try
                Dim strQuery As String
                ' These ten columns are the nine from InsertAutoKeys plus the key column at the
                ' front.
                strQuery = "INSERT INTO [ProductCategory] ([fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup]) " & _
                           "VALUES (@fldProductCategoryID, @fldProductCategoryDescription, @fldProductCategoryActive, @ProductCategoryForeColor, @ProductCategoryBackColor, @ProductCategorySortOrder, @ProductCategoryDescription, @ProductID, @ProductCategoryActive, @fldProductCategoryGroup)"
                ' No transaction is attached, so this insert commits independently of anything
                ' else the caller does on the connection.
                Using scCommand As New SqlClient.SqlCommand(strQuery, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The key is sent as BigInt, matching the Long key used by the typed Insert
                    ' and Update overloads.
                    scCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = drRow(FieldNamefldProductCategoryID)
                    scCommand.Parameters.Add("@fldProductCategoryDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCategoryDescription)
                    scCommand.Parameters.Add("@fldProductCategoryActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductCategoryActive)
                    scCommand.Parameters.Add("@ProductCategoryForeColor", SqlDbType.Char).Value = drRow(FieldNameProductCategoryForeColor)
                    scCommand.Parameters.Add("@ProductCategoryBackColor", SqlDbType.Char).Value = drRow(FieldNameProductCategoryBackColor)
                    scCommand.Parameters.Add("@ProductCategorySortOrder", SqlDbType.Int).Value = drRow(FieldNameProductCategorySortOrder)
                    scCommand.Parameters.Add("@ProductCategoryDescription", SqlDbType.NVarChar).Value = drRow(FieldNameProductCategoryDescription)
                    scCommand.Parameters.Add("@ProductID", SqlDbType.Decimal).Value = drRow(FieldNameProductID)
                    scCommand.Parameters.Add("@ProductCategoryActive", SqlDbType.Bit).Value = drRow(FieldNameProductCategoryActive)
                    scCommand.Parameters.Add("@fldProductCategoryGroup", SqlDbType.Int).Value = drRow(FieldNamefldProductCategoryGroup)

                    scCommand.ExecuteNonQuery()
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch exApp As Exception
                objTrace.Exception(exApp)
                ' This message uses the Insert prefix, the same text the typed Insert overloads
                ' produce.
                Throw New ApplicationException("clsDbProductCategory.Insert: Error inserting record to table ""ProductCategory"": " + exApp.Message, exApp)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Typed-argument auto-key insert inside the caller's transaction that returns the new
    ''' fldProductCategoryID. Optional columns are passed as Nothing or as an empty Nullable to
    ''' store NULL. strfldProductCategoryDescription and blnfldProductCategoryActive have no such
    ''' mapping and are sent as given.
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlClient.SqlConnection,
                                  ByVal stTransaction As SqlClient.SqlTransaction,
                                  ByVal strfldProductCategoryDescription As String,
                                  ByVal blnfldProductCategoryActive As Boolean,
                                  ByVal strProductCategoryForeColor As String,
                                  ByVal strProductCategoryBackColor As String,
                                  ByVal intProductCategorySortOrder As Nullable(Of Integer),
                                  ByVal strProductCategoryDescription As String,
                                  ByVal decProductID As Nullable(Of Decimal),
                                  ByVal blnProductCategoryActive As Nullable(Of Boolean),
                                  ByVal intfldProductCategoryGroup As Nullable(Of Integer)) As Long

        Using objTrace As New TraceObject()
            Try
                Dim strQuery As String
                strQuery = "INSERT INTO [ProductCategory] ([fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup]) " & _
                           "VALUES (@fldProductCategoryDescription, @fldProductCategoryActive, @ProductCategoryForeColor, @ProductCategoryBackColor, @ProductCategorySortOrder, @ProductCategoryDescription, @ProductID, @ProductCategoryActive, @fldProductCategoryGroup)"
                ' Passing stTransaction puts the insert in the caller's unit of work, so it is
                ' undone if that transaction rolls back; scConnection must be the connection the
                ' transaction belongs to.
                Using scCommand As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldProductCategoryDescription", SqlDbType.VarChar).Value = strfldProductCategoryDescription
                    ' A plain Boolean cannot be empty, so this column always receives True or
                    ' False.
                    scCommand.Parameters.Add("@fldProductCategoryActive", SqlDbType.Bit).Value = blnfldProductCategoryActive

                    ' Each optional argument below follows one pattern: Nothing or no value
                    ' becomes DBNull.Value, which stores NULL, and anything else is sent. For
                    ' example, a ForeColor of Nothing stores NULL, while an empty string is still
                    ' a value and is sent as such.
                    If strProductCategoryForeColor Is Nothing Then
                        scCommand.Parameters.Add("@ProductCategoryForeColor", SqlDbType.Char).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCategoryForeColor", SqlDbType.Char).Value = strProductCategoryForeColor
                    End If

                    If strProductCategoryBackColor Is Nothing Then
                        scCommand.Parameters.Add("@ProductCategoryBackColor", SqlDbType.Char).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCategoryBackColor", SqlDbType.Char).Value = strProductCategoryBackColor
                    End If

                    If Not intProductCategorySortOrder.HasValue Then
                        scCommand.Parameters.Add("@ProductCategorySortOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        ' Assigning the Nullable boxes its underlying Integer, so a SortOrder of 5
                        ' arrives as a plain boxed 5.
                        scCommand.Parameters.Add("@ProductCategorySortOrder", SqlDbType.Int).Value = intProductCategorySortOrder
                    End If

                    If strProductCategoryDescription Is Nothing Then
                        scCommand.Parameters.Add("@ProductCategoryDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCategoryDescription", SqlDbType.NVarChar).Value = strProductCategoryDescription
                    End If

                    ' An empty decProductID stores NULL; a value such as 1234.5 is sent as the
                    ' Decimal 1234.5.
                    If Not decProductID.HasValue Then
                        scCommand.Parameters.Add("@ProductID", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductID", SqlDbType.Decimal).Value = decProductID
                    End If

                    If Not blnProductCategoryActive.HasValue Then
                        scCommand.Parameters.Add("@ProductCategoryActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCategoryActive", SqlDbType.Bit).Value = blnProductCategoryActive
                    End If

                    If Not intfldProductCategoryGroup.HasValue Then
                        scCommand.Parameters.Add("@fldProductCategoryGroup", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductCategoryGroup", SqlDbType.Int).Value = intfldProductCategoryGroup
                    End If


                    ' The insert runs before the identity query, and both commands share the same
                    ' connection and transaction.
                    scCommand.ExecuteNonQuery()
                End Using

                'Get the identity value for an autogenerating primary key field
                Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    ' The identity query also carries stTransaction, since SqlClient will not run
                    ' a command without it on a connection with a pending transaction.
                    scCommand.CommandTimeout = 60
                    ' Assigning to the function name sets the return value. CLng turns the Decimal
                    ' from @@Identity into a Long, so 42D becomes 42. If the query yields NULL,
                    ' CLng cannot convert DBNull, and that failure is wrapped below like any
                    ' other.
                    Insert = CLng(scCommand.ExecuteScalar())
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch exApp As Exception
                objTrace.Exception(exApp)
                ' The return value is set only after both commands succeed, so the caller gets
                ' either a key or this exception, never a partial result.
                Throw New ApplicationException("clsDbProductCategory.Insert: Error inserting record to table ""ProductCategory"": " + exApp.Message, exApp)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Manual-key counterpart of the Insert function: the caller supplies lngfldProductCategoryID,
    ''' the same NULL mapping applies to the optional columns, and nothing is returned or read back.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlClient.SqlConnection,
                                  ByVal stTransaction As SqlClient.SqlTransaction,
                                  ByVal lngfldProductCategoryID As Long,
                                  ByVal strfldProductCategoryDescription As String,
                                  ByVal blnfldProductCategoryActive As Boolean,
                                  ByVal strProductCategoryForeColor As String,
                                  ByVal strProductCategoryBackColor As String,
                                  ByVal intProductCategorySortOrder As Nullable(Of Integer),
                                  ByVal strProductCategoryDescription As String,
                                  ByVal decProductID As Nullable(Of Decimal),
                                  ByVal blnProductCategoryActive As Nullable(Of Boolean),
                                  ByVal intfldProductCategoryGroup As Nullable(Of Integer))

        Using objTrace As New TraceObject()
            Try
                Dim strQuery As String
                strQuery = "INSERT INTO [ProductCategory] ([fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup]) " & _
                           "VALUES (@fldProductCategoryID, @fldProductCategoryDescription, @fldProductCategoryActive, @ProductCategoryForeColor, @ProductCategoryBackColor, @ProductCategorySortOrder, @ProductCategoryDescription, @ProductID, @ProductCategoryActive, @fldProductCategoryGroup)"
                Using scCommand As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The caller's key goes in as BigInt; no identity query follows, so the caller
                    ' must already know the key it inserted.
                    scCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = lngfldProductCategoryID
                    scCommand.Parameters.Add("@fldProductCategoryDescription", SqlDbType.VarChar).Value = strfldProductCategoryDescription
                    scCommand.Parameters.Add("@fldProductCategoryActive", SqlDbType.Bit).Value = blnfldProductCategoryActive

                    ' This uses the same Nothing-to-DBNull mapping as the auto-key Insert, so keep
                    ' both overloads in step when a column changes.
                    If strProductCategoryForeColor Is Nothing Then
                        scCommand.Parameters.Add("@ProductCategoryForeColor", SqlDbType.Char).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCategoryForeColor", SqlDbType.Char).Value = strProductCategoryForeColor
                    End If

                    If strProductCategoryBackColor Is Nothing Then
                        scCommand.Parameters.Add("@ProductCategoryBackColor", SqlDbType.Char).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCategoryBackColor", SqlDbType.Char).Value = strProductCategoryBackColor
                    End If

                    If Not intProductCategorySortOrder.HasValue Then
                        scCommand.Parameters.Add("@ProductCategorySortOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCategorySortOrder", SqlDbType.Int).Value = intProductCategorySortOrder
                    End If

                    If strProductCategoryDescription Is Nothing Then
                        scCommand.Parameters.Add("@ProductCategoryDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCategoryDescription", SqlDbType.NVarChar).Value = strProductCategoryDescription
                    End If

                    If Not decProductID.HasValue Then
                        scCommand.Parameters.Add("@ProductID", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductID", SqlDbType.Decimal).Value = decProductID
                    End If

                    If Not blnProductCategoryActive.HasValue Then
                        scCommand.Parameters.Add("@ProductCategoryActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCategoryActive", SqlDbType.Bit).Value = blnProductCategoryActive
                    End If

                    If Not intfldProductCategoryGroup.HasValue Then
                        scCommand.Parameters.Add("@fldProductCategoryGroup", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductCategoryGroup", SqlDbType.Int).Value = intfldProductCategoryGroup
                    End If


                    scCommand.ExecuteNonQuery()
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch exApp As Exception
                objTrace.Exception(exApp)
                Throw New ApplicationException("clsDbProductCategory.Insert: Error inserting record to table ""ProductCategory"": " + exApp.Message, exApp)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Same as the connection-only InsertAutoKeys, but both the insert and the identity query are
    ''' enlisted in stTransaction. The key written into drRow therefore refers to a row that
    ''' disappears again if the caller rolls back.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlClient.SqlConnection,
                                  ByVal stTransaction As SqlClient.SqlTransaction,
                                  ByVal drRow As clsDrProductCategory)

        Using objTrace As New TraceObject()
            Try
                Dim strQuery As String
                strQuery = "INSERT INTO [ProductCategory] ([fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup]) " & _
                           "VALUES (@fldProductCategoryDescription, @fldProductCategoryActive, @ProductCategoryForeColor, @ProductCategoryBackColor, @ProductCategorySortOrder, @ProductCategoryDescription, @ProductID, @ProductCategoryActive, @fldProductCategoryGroup)"
                ' Parameters come from drRow unchanged, as in the connection-only InsertAutoKeys,
                ' so empty columns must read as DBNull.Value.
                Using scCommand As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldProductCategoryDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCategoryDescription)
                    scCommand.Parameters.Add("@fldProductCategoryActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductCategoryActive)
                    scCommand.Parameters.Add("@ProductCategoryForeColor", SqlDbType.Char).Value = drRow(FieldNameProductCategoryForeColor)
                    scCommand.Parameters.Add("@ProductCategoryBackColor", SqlDbType.Char).Value = drRow(FieldNameProductCategoryBackColor)
                    scCommand.Parameters.Add("@ProductCategorySortOrder", SqlDbType.Int).Value = drRow(FieldNameProductCategorySortOrder)
                    scCommand.Parameters.Add("@ProductCategoryDescription", SqlDbType.NVarChar).Value = drRow(FieldNameProductCategoryDescription)
                    scCommand.Parameters.Add("@ProductID", SqlDbType.Decimal).Value = drRow(FieldNameProductID)
                    scCommand.Parameters.Add("@ProductCategoryActive", SqlDbType.Bit).Value = drRow(FieldNameProductCategoryActive)
                    scCommand.Parameters.Add("@fldProductCategoryGroup", SqlDbType.Int).Value = drRow(FieldNamefldProductCategoryGroup)

                    scCommand.ExecuteNonQuery()
                End Using

                'Get the identity value for an autogenerating primary key field
                Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The identity is read inside the same transaction, directly after the insert,
                    ' so it is the value that insert produced unless something else on this
                    ' connection created an identity in between.
                    drRow(FieldNamefldProductCategoryID) = scCommand.ExecuteScalar()
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch exApp As Exception
                objTrace.Exception(exApp)
                Throw New ApplicationException("clsDbProductCategory.InsertAutoKeys: Error inserting record to table ""ProductCategory"": " + exApp.Message, exApp)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Transaction-enlisted version of the row-based manual-key insert; the row's own
    ''' fldProductCategoryID is sent, and drRow is not modified.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlClient.SqlConnection,
                                  ByVal stTransaction As SqlClient.SqlTransaction,
                                  ByVal drRow As clsDrProductCategory)

        Using objTrace As New TraceObject()
            Try
                Dim strQuery As String
                strQuery = "INSERT INTO [ProductCategory] ([fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup]) " & _
                           "VALUES (@fldProductCategoryID, @fldProductCategoryDescription, @fldProductCategoryActive, @ProductCategoryForeColor, @ProductCategoryBackColor, @ProductCategorySortOrder, @ProductCategoryDescription, @ProductID, @ProductCategoryActive, @fldProductCategoryGroup)"
                Using scCommand As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' drRow's key must already hold a value, because unlike InsertAutoKeys nothing
                    ' here fills it in.
                    scCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = drRow(FieldNamefldProductCategoryID)
                    scCommand.Parameters.Add("@fldProductCategoryDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCategoryDescription)
                    scCommand.Parameters.Add("@fldProductCategoryActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductCategoryActive)
                    scCommand.Parameters.Add("@ProductCategoryForeColor", SqlDbType.Char).Value = drRow(FieldNameProductCategoryForeColor)
                    scCommand.Parameters.Add("@ProductCategoryBackColor", SqlDbType.Char).Value = drRow(FieldNameProductCategoryBackColor)
                    scCommand.Parameters.Add("@ProductCategorySortOrder", SqlDbType.Int).Value = drRow(FieldNameProductCategorySortOrder)
                    scCommand.Parameters.Add("@ProductCategoryDescription", SqlDbType.NVarChar).Value = drRow(FieldNameProductCategoryDescription)
                    scCommand.Parameters.Add("@ProductID", SqlDbType.Decimal).Value = drRow(FieldNameProductID)
                    scCommand.Parameters.Add("@ProductCategoryActive", SqlDbType.Bit).Value = drRow(FieldNameProductCategoryActive)
                    scCommand.Parameters.Add("@fldProductCategoryGroup", SqlDbType.Int).Value = drRow(FieldNamefldProductCategoryGroup)

                    scCommand.ExecuteNonQuery()
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch exApp As Exception
                objTrace.Exception(exApp)
                Throw New ApplicationException("clsDbProductCategory.Insert: Error inserting record to table ""ProductCategory"": " + exApp.Message, exApp)
            End Try
        End Using

    End Sub

#End Region

#Region "Update Method"

    ''' <summary>
    ''' Overwrites all nine non-key columns of the row whose fldProductCategoryID equals
    ''' lngfldProductCategoryID, using the same NULL mapping as Insert. It takes no connection or
    ''' transaction, so it cannot join a caller's transaction and its change commits on its own.
    ''' </summary>
    Friend Shared Sub Update(ByVal lngfldProductCategoryID As Long,
                                  ByVal strfldProductCategoryDescription As String,
                                  ByVal blnfldProductCategoryActive As Boolean,
                                  ByVal strProductCategoryForeColor As String,
                                  ByVal strProductCategoryBackColor As String,
                                  ByVal intProductCategorySortOrder As Nullable(Of Integer),
                                  ByVal strProductCategoryDescription As String,
                                  ByVal decProductID As Nullable(Of Decimal),
                                  ByVal blnProductCategoryActive As Nullable(Of Boolean),
                                  ByVal intfldProductCategoryGroup As Nullable(Of Integer))

        Using objTrace As New TraceObject()
            Try
                Dim strQuery As String
                ' Every column is set, so an optional argument left as Nothing clears that column
                ' to NULL rather than keeping its stored value.
                strQuery = "UPDATE [ProductCategory] SET [fldProductCategoryDescription] = @fldProductCategoryDescription, [fldProductCategoryActive] = @fldProductCategoryActive, [ProductCategoryForeColor] = @ProductCategoryForeColor, [ProductCategoryBackColor] = @ProductCategoryBackColor, [ProductCategorySortOrder] = @ProductCategorySortOrder, [ProductCategoryDescription] = @ProductCategoryDescription, [ProductID] = @ProductID, [ProductCategoryActive] = @ProductCategoryActive, [fldProductCategoryGroup] = @fldProductCategoryGroup WHERE [fldProductCategoryID] = @fldProductCategoryID"
                ' Each call opens a fresh connection from g_strConnectionString, and the Using
                ' releases it even if the update throws.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strQuery, scConnection)
                        scCommand.CommandTimeout = 60
                        ' SqlClient binds parameters by name, so the key can be added first even
                        ' though it appears last in the query.
                        scCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = lngfldProductCategoryID
                        scCommand.Parameters.Add("@fldProductCategoryDescription", SqlDbType.VarChar).Value = strfldProductCategoryDescription
                        scCommand.Parameters.Add("@fldProductCategoryActive", SqlDbType.Bit).Value = blnfldProductCategoryActive
                        If strProductCategoryForeColor Is Nothing Then
                            scCommand.Parameters.Add("@ProductCategoryForeColor", SqlDbType.Char).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductCategoryForeColor", SqlDbType.Char).Value = strProductCategoryForeColor
                        End If
                        If strProductCategoryBackColor Is Nothing Then
                            scCommand.Parameters.Add("@ProductCategoryBackColor", SqlDbType.Char).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductCategoryBackColor", SqlDbType.Char).Value = strProductCategoryBackColor
                        End If
                        If Not intProductCategorySortOrder.HasValue Then
                            scCommand.Parameters.Add("@ProductCategorySortOrder", SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductCategorySortOrder", SqlDbType.Int).Value = intProductCategorySortOrder
                        End If
                        If strProductCategoryDescription Is Nothing Then
                            scCommand.Parameters.Add("@ProductCategoryDescription", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductCategoryDescription", SqlDbType.NVarChar).Value = strProductCategoryDescription
                        End If
                        If Not decProductID.HasValue Then
                            scCommand.Parameters.Add("@ProductID", SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductID", SqlDbType.Decimal).Value = decProductID
                        End If
                        If Not blnProductCategoryActive.HasValue Then
                            scCommand.Parameters.Add("@ProductCategoryActive", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductCategoryActive", SqlDbType.Bit).Value = blnProductCategoryActive
                        End If
                        If Not intfldProductCategoryGroup.HasValue Then
                            scCommand.Parameters.Add("@fldProductCategoryGroup", SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldProductCategoryGroup", SqlDbType.Int).Value = intfldProductCategoryGroup
                        End If

                        ' The affected-row count is discarded. An ID that matches no row updates
                        ' nothing and raises no error, so callers cannot tell a missing record
                        ' from a successful update.
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' This Close runs only on success; on an exception, the Using's Dispose closes
                    ' the connection instead.
                    scConnection.Close()
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch exApp As Exception
                objTrace.Exception(exApp)
                ' Callers see an ApplicationException with the original as InnerException, whether
                ' the failure came from opening the connection or from the update itself.
                Throw New ApplicationException("clsDbProductCategory.Update: Error updating record in table ""ProductCategory"": " + exApp.Message, exApp)
            End Try
        End Using

    End Sub

#End Region

End Class
