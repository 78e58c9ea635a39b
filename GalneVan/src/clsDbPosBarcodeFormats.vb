Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosBarcodeFormats

#Region "Field Constants"

    ''' <summary>
    ''' Column names and SqlDbTypes of PosBarcodeFormats. The row-based methods index drRow by these
    ''' names, while every SQL string in this class spells the column names out literally. Renaming
    ''' a column means changing both the constant and those strings.
    ''' </summary>
    Public Const FieldNameID As String = "ID"
    Public Const FieldTypeID As SqlDbType = SqlDbType.Int

    Public Const FieldNamePrefixMatch As String = "PrefixMatch"
    Public Const FieldTypePrefixMatch As SqlDbType = SqlDbType.VarChar

    Public Const FieldNameDataFormat As String = "DataFormat"
    Public Const FieldTypeDataFormat As SqlDbType = SqlDbType.VarChar

#End Region

    Private Shared m_dtFormats As clsDtPosBarcodeFormats

    ''' <summary>
    ''' Returns new primary key
    ''' </summary>
    Friend Shared Function Insert(ByVal strPrefixMatch As String, ByVal strDataFormat As String) As Integer
        ' Inserts without an ID so the server assigns it, then returns that value. It opens and
        ' closes its own connection, so it cannot take part in a caller's transaction.
        Using objTrace As New TraceObject
            Try

                ' Create SQL command
                Const strSQL As String = "INSERT INTO [PosBarcodeFormats] ([PrefixMatch], [DataFormat]) VALUES (@PrefixMatch, @DataFormat)"

                ' Open connection and create command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Create command
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' 60 seconds, twice the SqlClient default of 30. Every command in this
                        ' class uses the same value.
                        scCommand.CommandTimeout = 60

                        ' Add parameters
                        scCommand.Parameters.Add("@PrefixMatch", SqlDbType.VarChar).Value = strPrefixMatch
                        ' Parameters are sent as VarChar without a size, so each size follows the
                        ' length of its value. A Nothing string leaves the parameter value unset,
                        ' which SqlClient treats as a missing parameter rather than SQL NULL, and
                        ' the insert fails.
                        scCommand.Parameters.Add("@DataFormat", SqlDbType.VarChar).Value = strDataFormat

                        ' Insert record
                        scCommand.ExecuteNonQuery()
                    End Using

                    ' Get new id
                    Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                        ' @@Identity is read by a second command on the same open connection right
                        ' after the insert. It only sees identity values generated on this
                        ' connection, so both commands must share scConnection. It is NULL when no
                        ' identity value was generated there. The value arrives as a decimal, and
                        ' CInt throws on DBNull or on anything above Int32.MaxValue; either error
                        ' is wrapped below.
                        scCommand.CommandTimeout = 60
                        ' Execute command
                        ' Function result
                        Insert = CInt(scCommand.ExecuteScalar())
                    End Using

                    ' Dispose at End Using also closes the connection, including when an exception
                    ' leaves the block early.
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' Caught ahead of the general handler, so an aborted thread is logged and rethrown
                ' unchanged instead of being wrapped in ApplicationException.
                objTrace.Exception(ex)

                ' Re-throw exception
                Throw

            Catch ex As Exception
                ' Every other failure, SqlException included, is rethrown as ApplicationException
                ' with the original as InnerException. Callers that catch SqlException directly
                ' will not see it.
                objTrace.Exception(ex)

                ' Throw exception
                Throw New ApplicationException("clsDbPosBarcodeFormats.Insert: Error inserting record to table ""PosBarcodeFormats"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' No return value for passed primary key
    ''' </summary>
    Friend Shared Sub Insert(ByVal intID As Integer, ByVal strPrefixMatch As String, ByVal strDataFormat As String)
        ' Writes intID into [ID] as given. No check for an existing row is made here, so any
        ' rejection comes from the server and is wrapped below.
        Using objTrace As New TraceObject
            Try

                ' Create SQL command
                Const strSQL As String = "INSERT INTO [PosBarcodeFormats] ([ID], [PrefixMatch], [DataFormat]) VALUES (@ID, @PrefixMatch, @DataFormat)"

                ' Open connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Create command, add parameters and execute command
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        ' Add parameters
                        scCommand.Parameters.Add("@ID", SqlDbType.Int).Value = intID
                        scCommand.Parameters.Add("@PrefixMatch", SqlDbType.VarChar).Value = strPrefixMatch
                        scCommand.Parameters.Add("@DataFormat", SqlDbType.VarChar).Value = strDataFormat

                        ' Insert record
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)

                ' Re-throw exception
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)

                ' Throw exception
                Throw New ApplicationException("clsDbPosBarcodeFormats.Insert: Error inserting record to table ""PosBarcodeFormats"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Wizard-generated method originally called when inserting a record to a table with an auto-increment primary key.  The auto-increment value will be set on the record object so that it may be used after inserting.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDrPosBarcodeFormats)
        ' Row counterpart of the auto-key Insert. PrefixMatch and DataFormat are read from drRow
        ' through the field-name constants, and the generated ID is written back into
        ' drRow(FieldNameID). No transaction is used, so if the insert succeeds but reading the
        ' identity fails, the row exists in the table while drRow keeps its old ID.
        Using objTrace As New TraceObject
            Try

                ' Create SQL command
                Const strSQL As String = "INSERT INTO [PosBarcodeFormats] ([PrefixMatch], [DataFormat]) VALUES (@PrefixMatch, @DataFormat)"

                ' Open connection and create command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Create command
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        ' Add parameters
                        scCommand.Parameters.Add("@PrefixMatch", SqlDbType.VarChar).Value = drRow(FieldNamePrefixMatch)
                        ' If the row holds DBNull for a column, SQL NULL is sent. The row is
                        ' otherwise left unchanged until the identity is written back.
                        scCommand.Parameters.Add("@DataFormat", SqlDbType.VarChar).Value = drRow(FieldNameDataFormat)

                        ' Insert record
                        scCommand.ExecuteNonQuery()
                    End Using

                    ' Create command
                    Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                        ' Unlike Insert, the raw ExecuteScalar result goes into the row with no
                        ' CInt. The ID column receives the numeric value, or DBNull, unconverted
                        ' by this code.
                        scCommand.CommandTimeout = 60

                        ' Set primary key
                        drRow(FieldNameID) = scCommand.ExecuteScalar()
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)

                ' Re-throw exception
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)

                ' Throw exception
                Throw New ApplicationException("clsDbPosBarcodeFormats.InsertAutoKeys: Error inserting record to table ""PosBarcodeFormats"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Wizard-generated method originally called when inserting a record to a table with manually set primary key(s)
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrPosBarcodeFormats)
        ' Inserts the ID already held in drRow. The row itself is not changed by this call.
        Using objTrace As New TraceObject
            Try

                ' Create SQL command
                Const strSQL As String = "INSERT INTO [PosBarcodeFormats] ([ID], [PrefixMatch], [DataFormat]) VALUES (@ID, @PrefixMatch, @DataFormat)"

                ' Open connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Create command, add parameters and execute command
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        ' Add parameters
                        scCommand.Parameters.Add("@ID", SqlDbType.Int).Value = drRow(FieldNameID)
                        scCommand.Parameters.Add("@PrefixMatch", SqlDbType.VarChar).Value = drRow(FieldNamePrefixMatch)
                        scCommand.Parameters.Add("@DataFormat", SqlDbType.VarChar).Value = drRow(FieldNameDataFormat)

                        ' Insert record
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)

                ' Re-throw exception
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)

                ' Throw exception
                Throw New ApplicationException("clsDbPosBarcodeFormats.Insert: Error inserting record to table ""PosBarcodeFormats"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Overload to consume existing <see cref="SqlConnection">database connection</see>.  Returns new primary key
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal strPrefixMatch As String, ByVal strDataFormat As String) As Integer
        Using objTrace As New TraceObject
            Try

                ' Create SQL command
                Const strSQL As String = "INSERT INTO [PosBarcodeFormats] ([PrefixMatch], [DataFormat]) VALUES (@PrefixMatch, @DataFormat)"

                ' Create command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' scConnection belongs to the caller: it must already be open and is neither
                    ' opened nor closed here. The command carries no transaction, so SqlClient
                    ' rejects it if the connection has a pending transaction.
                    scCommand.CommandTimeout = 60

                    ' Add parameters
                    scCommand.Parameters.Add("@PrefixMatch", SqlDbType.VarChar).Value = strPrefixMatch
                    scCommand.Parameters.Add("@DataFormat", SqlDbType.VarChar).Value = strDataFormat

                    ' Insert record
                    scCommand.ExecuteNonQuery()
                End Using

                ' Get new id
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                    ' Must run on the same connection as the insert above, because @@Identity only
                    ' reports identity values generated on that connection.
                    scCommand.CommandTimeout = 60
                    ' Execute command
                    ' Function result
                    Insert = CInt(scCommand.ExecuteScalar())
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)

                ' Re-throw exception
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)

                ' Throw exception
                Throw New ApplicationException("clsDbPosBarcodeFormats.Insert: Error inserting record to table ""PosBarcodeFormats"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Overload to consume existing <see cref="SqlConnection">database connection</see>.  No return value for passed primary key
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal intID As Integer, ByVal strPrefixMatch As String, ByVal strDataFormat As String)
        ' Explicit-ID insert on the caller's connection. The connection is left open after return,
        ' and no transaction is attached.
        Using objTrace As New TraceObject
            Try

                ' Create SQL command
                Const strSQL As String = "INSERT INTO [PosBarcodeFormats] ([ID], [PrefixMatch], [DataFormat]) VALUES (@ID, @PrefixMatch, @DataFormat)"

                ' Create command and add parameters
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    ' Add parameters
                    scCommand.Parameters.Add("@ID", SqlDbType.Int).Value = intID
                    scCommand.Parameters.Add("@PrefixMatch", SqlDbType.VarChar).Value = strPrefixMatch
                    scCommand.Parameters.Add("@DataFormat", SqlDbType.VarChar).Value = strDataFormat

                    ' Insert record
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)

                ' Re-throw exception
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)

                ' Throw exception
                Throw New ApplicationException("clsDbPosBarcodeFormats.Insert: Error inserting record to table ""PosBarcodeFormats"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Overload to consume existing <see cref="SqlConnection">database connection</see>.  Wizard-generated method originally called when inserting a record to a table with an auto-increment primary key.  The auto-increment value will be set on the record object so that it may be used after inserting.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPosBarcodeFormats)
        ' Same write-back of the generated ID into drRow as the own-connection version, but on the
        ' caller's open connection, which stays open.
        Using objTrace As New TraceObject
            Try

                ' Create SQL command
                Const strSQL As String = "INSERT INTO [PosBarcodeFormats] ([PrefixMatch], [DataFormat]) VALUES (@PrefixMatch, @DataFormat)"

                ' Create command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    ' Add parameters
                    scCommand.Parameters.Add("@PrefixMatch", SqlDbType.VarChar).Value = drRow(FieldNamePrefixMatch)
                    scCommand.Parameters.Add("@DataFormat", SqlDbType.VarChar).Value = drRow(FieldNameDataFormat)

                    ' Insert record
                    scCommand.ExecuteNonQuery()
                End Using

                ' Create command
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                    scCommand.CommandTimeout = 60

                    ' Set primary key
                    drRow(FieldNameID) = scCommand.ExecuteScalar()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)

                ' Re-throw exception
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)

                ' Throw exception
                Throw New ApplicationException("clsDbPosBarcodeFormats.InsertAutoKeys: Error inserting record to table ""PosBarcodeFormats"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Overload to consume existing <see cref="SqlConnection">database connection</see>.  Wizard-generated method originally called when inserting a record to a table with manually set primary key(s)
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPosBarcodeFormats)
        ' Inserts drRow's own ID on the caller's open connection. Neither the connection nor drRow
        ' is changed.
        Using objTrace As New TraceObject
            Try

                ' Create SQL command
                Const strSQL As String = "INSERT INTO [PosBarcodeFormats] ([ID], [PrefixMatch], [DataFormat]) VALUES (@ID, @PrefixMatch, @DataFormat)"

                ' Create command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    ' Add parameters
                    scCommand.Parameters.Add("@ID", SqlDbType.Int).Value = drRow(FieldNameID)
                    scCommand.Parameters.Add("@PrefixMatch", SqlDbType.VarChar).Value = drRow(FieldNamePrefixMatch)
                    scCommand.Parameters.Add("@DataFormat", SqlDbType.VarChar).Value = drRow(FieldNameDataFormat)

                    ' Insert record
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)

                ' Re-throw exception
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)

                ' Throw exception
                Throw New ApplicationException("clsDbPosBarcodeFormats.Insert: Error inserting record to table ""PosBarcodeFormats"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Overload to consume existing <see cref="SqlConnection">database connection</see> and <see cref="SqlTransaction">database transaction</see>.  Returns new primary key
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strPrefixMatch As String, ByVal strDataFormat As String) As Integer
        Using objTrace As New TraceObject
            Try

                ' Create SQL command
                Const strSQL As String = "INSERT INTO [PosBarcodeFormats] ([PrefixMatch], [DataFormat]) VALUES (@PrefixMatch, @DataFormat)"

                ' Create command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' When the caller's connection has a pending transaction, SqlClient rejects
                    ' any command on it that does not carry that transaction. That is why
                    ' stTransaction is passed to both commands here.
                    scCommand.CommandTimeout = 60

                    ' Add parameters
                    scCommand.Parameters.Add("@PrefixMatch", SqlDbType.VarChar).Value = strPrefixMatch
                    scCommand.Parameters.Add("@DataFormat", SqlDbType.VarChar).Value = strDataFormat

                    ' Insert record
                    scCommand.ExecuteNonQuery()
                End Using

                ' Get new id
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    ' The key is read inside the caller's transaction. If the caller later rolls
                    ' back, the returned value names no row.
                    scCommand.CommandTimeout = 60
                    ' Execute command
                    ' Function result
                    Insert = CInt(scCommand.ExecuteScalar())
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)

                ' Re-throw exception
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)

                ' Throw exception
                Throw New ApplicationException("clsDbPosBarcodeFormats.Insert: Error inserting record to table ""PosBarcodeFormats"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Overload to consume existing <see cref="SqlConnection">database connection</see> and <see cref="SqlTransaction">database transaction</see>.  No return value for passed primary key
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intID As Integer, ByVal strPrefixMatch As String, ByVal strDataFormat As String)
        ' Explicit-ID insert inside the caller's transaction. Whether the row persists depends on
        ' the caller's commit.
        Using objTrace As New TraceObject
            Try

                ' Create SQL command
                Const strSQL As String = "INSERT INTO [PosBarcodeFormats] ([ID], [PrefixMatch], [DataFormat]) VALUES (@ID, @PrefixMatch, @DataFormat)"

                ' Create command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' Add parameters
                    scCommand.Parameters.Add("@ID", SqlDbType.Int).Value = intID
                    scCommand.Parameters.Add("@PrefixMatch", SqlDbType.VarChar).Value = strPrefixMatch
                    scCommand.Parameters.Add("@DataFormat", SqlDbType.VarChar).Value = strDataFormat

                    ' Insert record
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)

                ' Re-throw exception
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)

                ' Throw exception
                Throw New ApplicationException("clsDbPosBarcodeFormats.Insert: Error inserting record to table ""PosBarcodeFormats"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Overload to consume existing <see cref="SqlConnection">database connection</see> and <see cref="SqlTransaction">database transaction</see>.  Wizard-generated method originally called when inserting a record to a table with an auto-increment primary key.  The auto-increment value will be set on the record object so that it may be used after inserting.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPosBarcodeFormats)
        Using objTrace As New TraceObject
            Try

                ' Create SQL command
                Const strSQL As String = "INSERT INTO [PosBarcodeFormats] ([PrefixMatch], [DataFormat]) VALUES (@PrefixMatch, @DataFormat)"

                ' Create command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' Add parameters
                    scCommand.Parameters.Add("@PrefixMatch", SqlDbType.VarChar).Value = drRow(FieldNamePrefixMatch)
                    scCommand.Parameters.Add("@DataFormat", SqlDbType.VarChar).Value = drRow(FieldNameDataFormat)

                    ' Insert record
                    scCommand.ExecuteNonQuery()
                End Using

                ' Create command
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    ' If the caller later rolls back the transaction, drRow keeps an ID that names
                    ' no row.
                    scCommand.CommandTimeout = 60

                    ' Set primary key
                    drRow(FieldNameID) = scCommand.ExecuteScalar()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)

                ' Re-throw exception
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)

                ' Throw exception
                Throw New ApplicationException("clsDbPosBarcodeFormats.InsertAutoKeys: Error inserting record to table ""PosBarcodeFormats"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Overload to consume existing <see cref="SqlConnection">database connection</see> and <see cref="SqlTransaction">database transaction</see>.  Wizard-generated method originally called when inserting a record to a table with manually set primary key(s)
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPosBarcodeFormats)
        ' Inserts drRow's own ID inside the caller's transaction. The row is only permanent if the
        ' caller commits.
        Using objTrace As New TraceObject
            Try

                ' Create SQL command
                Const strSQL As String = "INSERT INTO [PosBarcodeFormats] ([ID], [PrefixMatch], [DataFormat]) VALUES (@ID, @PrefixMatch, @DataFormat)"

                ' Create command
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' Add parameters
                    scCommand.Parameters.Add("@ID", SqlDbType.Int).Value = drRow(FieldNameID)
                    scCommand.Parameters.Add("@PrefixMatch", SqlDbType.VarChar).Value = drRow(FieldNamePrefixMatch)
                    scCommand.Parameters.Add("@DataFormat", SqlDbType.VarChar).Value = drRow(FieldNameDataFormat)

                    ' Insert record
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)

                ' Re-throw exception
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)

                ' Throw exception
                Throw New ApplicationException("clsDbPosBarcodeFormats.Insert: Error inserting record to table ""PosBarcodeFormats"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Update a row matching the primary key
    ''' </summary>
    Friend Shared Sub Update(ByVal intID As Integer, ByVal strPrefixMatch As String, ByVal strDataFormat As String)
        ' Matches the row by ID. The row count from ExecuteNonQuery is ignored, so an ID with no
        ' row changes nothing and raises no error.
        Using objTrace As New TraceObject
            Try

                ' Create SQL command
                Const strSQL As String = "UPDATE [PosBarcodeFormats] SET [PrefixMatch] = @PrefixMatch, [DataFormat] = @DataFormat WHERE [ID] = @ID"

                ' Open connection and create command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Create command
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        ' Add parameters
                        scCommand.Parameters.Add("@ID", SqlDbType.Int).Value = intID

                        ' Add parameters
                        scCommand.Parameters.Add("@PrefixMatch", SqlDbType.VarChar).Value = strPrefixMatch
                        scCommand.Parameters.Add("@DataFormat", SqlDbType.VarChar).Value = strDataFormat

                        ' Update record
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)

                ' Re-throw exception
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)

                ' Throw exception
                Throw New ApplicationException("clsDbPosBarcodeFormats.Update: Error updating record in table ""PosBarcodeFormats"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Update a row matching the passed data row
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrPosBarcodeFormats)
        ' Reads the key and the new values from drRow, which is not modified. A missing ID updates
        ' nothing, silently.
        Using objTrace As New TraceObject
            Try

                ' Create SQL command
                Const strSQL As String = "UPDATE [PosBarcodeFormats] SET [PrefixMatch] = @PrefixMatch, [DataFormat] = @DataFormat WHERE [ID] = @ID"

                ' Open connection and create command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Create command
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        ' Add parameters
                        scCommand.Parameters.Add("@ID", SqlDbType.Int).Value = drRow(FieldNameID)
                        scCommand.Parameters.Add("@PrefixMatch", SqlDbType.VarChar).Value = drRow(FieldNamePrefixMatch)
                        scCommand.Parameters.Add("@DataFormat", SqlDbType.VarChar).Value = drRow(FieldNameDataFormat)

                        ' Update record
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)

                ' Re-throw exception
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)

                ' Throw exception
                Throw New ApplicationException("clsDbPosBarcodeFormats.Update: Error updating record in table ""PosBarcodeFormats"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Update a row matching the primary key and update column data for the names passed in <paramref name="aspParams"/>
    ''' </summary>
    Friend Shared Sub Update(ByVal intID As Integer, ByVal ParamArray aspParams() As SqlParameter)
        ' Updates only the columns named by the parameters, and other columns keep their stored
        ' values. Types and sizes come from the caller's SqlParameter objects, unlike the other
        ' overloads, which always send VarChar.
        Using objTrace As New TraceObject
            Dim strSQL As String
            Dim lst As New List(Of String)
            Try
                ' With no parameters the SET list is empty and the statement becomes "UPDATE
                ' [PosBarcodeFormats] SET  WHERE [ID] = @ID", which the server rejects. That
                ' SqlException reaches the caller wrapped as an ApplicationException.
                For Each sp As SqlParameter In aspParams
                    ' This throw sits inside the Try, so the caller receives it wrapped in the
                    ' ApplicationException below, with the Update prefix added to the message.
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' Each parameter name doubles as the column name. For example, "@PrefixMatch"
                    ' yields "[PrefixMatch] = @PrefixMatch", and two parameters give
                    ' "[PrefixMatch] = @PrefixMatch, [DataFormat] = @DataFormat". A name that is
                    ' not a column of PosBarcodeFormats is caught only when the statement runs on
                    ' the server.
                    lst.Add("[" & sp.ParameterName.TrimStart("@"c) & "] = " & sp.ParameterName)
                Next

                ' Create SQL command
                strSQL = "UPDATE [PosBarcodeFormats] SET " & String.Join(", ", lst.ToArray) & " WHERE [ID] = @ID"

                ' Open connection and create command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Create command
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        ' Add parameters
                        scCommand.Parameters.Add("@ID", SqlDbType.Int).Value = intID

                        ' The caller's SqlParameter objects are attached to this command, not
                        ' copied. @ID is already in the collection, so a caller parameter also
                        ' named "@ID" would clash with it.
                        scCommand.Parameters.AddRange(aspParams)

                        ' Update record
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)

                ' Re-throw exception
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)

                ' Throw exception
                Throw New ApplicationException("clsDbPosBarcodeFormats.Update: Error updating record in table ""PosBarcodeFormats"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Overload to consume existing <see cref="SqlConnection">database connection</see>.  Update a row matching the primary key
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal intID As Integer, ByVal strPrefixMatch As String, ByVal strDataFormat As String)
        ' Uses the caller's open connection without a transaction, so it is rejected if
        ' scConnection has a pending transaction. The connection stays open after return.
        Using objTrace As New TraceObject
            Try

                ' Create SQL command
                Const strSQL As String = "UPDATE [PosBarcodeFormats] SET [PrefixMatch] = @PrefixMatch, [DataFormat] = @DataFormat WHERE [ID] = @ID"

                ' Create command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    ' Add parameters
                    scCommand.Parameters.Add("@ID", SqlDbType.Int).Value = intID
                    scCommand.Parameters.Add("@PrefixMatch", SqlDbType.VarChar).Value = strPrefixMatch
                    scCommand.Parameters.Add("@DataFormat", SqlDbType.VarChar).Value = strDataFormat

                    ' Update record
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)

                ' Re-throw exception
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)

                ' Throw exception
                Throw New ApplicationException("clsDbPosBarcodeFormats.Update: Error updating record in table ""PosBarcodeFormats"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

End Class
