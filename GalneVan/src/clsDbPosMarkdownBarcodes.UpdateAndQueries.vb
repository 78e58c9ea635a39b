Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbPosMarkdownBarcodes
#Region "Constants"
#End Region
#Region "Methods"
    ''' <summary>
    ''' Update a specific row in the database
    ''' </summary>
    ''' <param name="scConnection"></param>
    ''' <param name="intID"></param>
    ''' <param name="strBarcode"></param>
    ''' <param name="decAmount"></param>
    ''' <param name="blnEnabled"></param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal intID As Integer, ByVal strBarcode As String, ByVal decAmount As Decimal, ByVal blnEnabled As Boolean)
        ' The caller owns scConnection: it must already be open, and it is left open. The row
        ' count from ExecuteNonQuery is ignored, so an ID that matches no row changes nothing and
        ' raises no error.
        Using toTrace As New TraceObject
            Try
                ' Create the SQL
                Dim strSQL As String = "UPDATE [PosMarkdownBarcodes] SET [Barcode] = @Barcode, [Amount] = @Amount, [Enabled] = @Enabled WHERE [ID] = @ID"
                ' Execute the SQL
                Using sqlcCommand As New SqlCommand(strSQL, scConnection)
                    ' Set SQL timeout
                    sqlcCommand.CommandTimeout = 60
                    ' Add SQL parameters
                    sqlcCommand.Parameters.Add("@ID", SqlDbType.Int).Value = intID
                    ' No size is given, so SqlClient takes it from the length of strBarcode. If
                    ' strBarcode is Nothing the value stays unset, SqlClient does not send it, and
                    ' the server reports @Barcode as not supplied. Writing NULL takes
                    ' DBNull.Value.
                    sqlcCommand.Parameters.Add("@Barcode", SqlDbType.VarChar).Value = strBarcode
                    sqlcCommand.Parameters.Add("@Amount", SqlDbType.Decimal).Value = decAmount
                    sqlcCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
                    ' Run the SQL
                    sqlcCommand.ExecuteNonQuery()
                End Using
            Catch ex As ThreadAbortException
                ' ThreadAbortException is logged and rethrown as it is, not wrapped, so callers
                ' still see the abort. The runtime would raise it again at the end of the catch
                ' block anyway.
                toTrace.Exception(ex)
                ' rethrow
                Throw
            Catch ex As Exception
                ' Log any errors with stack trace
                toTrace.Exception(ex)
                ' Any other failure is logged and rethrown as an ApplicationException. Its message
                ' names the method and the table, and the original exception is kept as
                ' InnerException.
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Update: Error updating record in table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The values are read from the row by column name without conversion, and a DBNull in the row
    ''' is written as NULL. The WHERE uses the ID held in the row, so the row must still carry the
    ''' ID it was read with.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPosMarkdownBarcodes)
        Using toTrace As New TraceObject
            Try
                ' Create the SQL
                Dim strSQL As String = "UPDATE [PosMarkdownBarcodes] SET [Barcode] = @Barcode, [Amount] = @Amount, [Enabled] = @Enabled WHERE [ID] = @ID"
                ' Execute the SQL
                Using sqlcCommand As New SqlCommand(strSQL, scConnection)
                    ' Set SQL timeout
                    sqlcCommand.CommandTimeout = 60
                    ' Add SQL parameters
                    sqlcCommand.Parameters.Add("@ID", SqlDbType.Int).Value = drRow(FieldNameID)
                    sqlcCommand.Parameters.Add("@Barcode", SqlDbType.VarChar).Value = drRow(FieldNameBarcode)
                    sqlcCommand.Parameters.Add("@Amount", SqlDbType.Decimal).Value = drRow(FieldNameAmount)
                    sqlcCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
                    ' Run the SQL
                    sqlcCommand.ExecuteNonQuery()
                End Using
            Catch ex As ThreadAbortException
                toTrace.Exception(ex)
                ' rethrow
                Throw
            Catch ex As Exception
                ' Log any errors with stack trace
                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Update: Error updating record in table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '''<summary>
    '''Update a specific row in the database (specific columns only)
    '''</summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal intID As Integer, ByVal ParamArray aspParams() As SqlParameter)
        ' Only the columns named by the parameters are written, and all other columns keep their
        ' values.
        Using toTrace As New TraceObject
            Try
                ' Create the SQL
                Dim aList As New List(Of String)
                ' Process parameters
                For Each spParam As SqlParameter In aspParams
                    ' Check if the parameter starts with @
                    If Not spParam.ParameterName.StartsWith("@") Then
                        ' A name without "@" is refused before any SQL is built, because the same
                        ' name serves both as the column and as the placeholder in the text.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Add col = @col
                    aList.Add("[" & spParam.ParameterName.TrimStart(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                ' Create command text
                Dim strSQL As String = "UPDATE [PosMarkdownBarcodes] SET " & String.Join(", ", aList.ToArray()) & " WHERE [ID] = @ID"
                ' Execute the SQL
                Using sqlcCommand As New SqlCommand(strSQL, scConnection)
                    ' Set SQL timeout
                    sqlcCommand.CommandTimeout = 60
                    ' Add SQL parameters
                    sqlcCommand.Parameters.Add("@ID", SqlDbType.Int).Value = intID

                    ' Add SET parameters.
                    sqlcCommand.Parameters.AddRange(aspParams)

                    ' Run the SQL
                    sqlcCommand.ExecuteNonQuery()
                End Using
            Catch ex As ThreadAbortException
                toTrace.Exception(ex)
                ' rethrow
                Throw
            Catch ex As Exception
                ' Log any errors with stack trace
                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Update: Error updating record in table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' stTransaction must be the pending transaction of scConnection, because SqlClient will not
    ''' run a command on a connection with a pending local transaction unless the command carries
    ''' it. Nothing here commits or rolls back; that is left to the caller.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intID As Integer, ByVal strBarcode As String, ByVal decAmount As Decimal, ByVal blnEnabled As Boolean)
        Using toTrace As New TraceObject
            Try
                ' Create the SQL
                Dim strSQL As String = "UPDATE [PosMarkdownBarcodes] SET [Barcode] = @Barcode, [Amount] = @Amount, [Enabled] = @Enabled WHERE [ID] = @ID"
                ' Execute the SQL
                Using sqlcCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Set SQL timeout
                    sqlcCommand.CommandTimeout = 60
                    ' Add SQL parameters
                    sqlcCommand.Parameters.Add("@ID", SqlDbType.Int).Value = intID
                    sqlcCommand.Parameters.Add("@Barcode", SqlDbType.VarChar).Value = strBarcode
                    sqlcCommand.Parameters.Add("@Amount", SqlDbType.Decimal).Value = decAmount
                    sqlcCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
                    ' Run the SQL
                    sqlcCommand.ExecuteNonQuery()
                End Using
            Catch ex As ThreadAbortException
                toTrace.Exception(ex)
                ' rethrow
                Throw
            Catch ex As Exception
                ' Log any errors with stack trace
                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Update: Error updating record in table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' This is the row-based form run inside stTransaction. The same ownership rules apply: the
    ''' connection stays open and the transaction stays pending.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPosMarkdownBarcodes)
        Using toTrace As New TraceObject
            Try
                ' Create the SQL
                Dim strSQL As String = "UPDATE [PosMarkdownBarcodes] SET [Barcode] = @Barcode, [Amount] = @Amount, [Enabled] = @Enabled WHERE [ID] = @ID"
                ' Execute the SQL
                Using sqlcCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Set SQL timeout
                    sqlcCommand.CommandTimeout = 60
                    ' Add SQL parameters
                    sqlcCommand.Parameters.Add("@ID", SqlDbType.Int).Value = drRow(FieldNameID)
                    sqlcCommand.Parameters.Add("@Barcode", SqlDbType.VarChar).Value = drRow(FieldNameBarcode)
                    sqlcCommand.Parameters.Add("@Amount", SqlDbType.Decimal).Value = drRow(FieldNameAmount)
                    sqlcCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
                    ' Run the SQL
                    sqlcCommand.ExecuteNonQuery()
                End Using
            Catch ex As ThreadAbortException
                toTrace.Exception(ex)
                ' rethrow
                Throw
            Catch ex As Exception
                ' Log any errors with stack trace
                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Update: Error updating record in table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '''<summary>
    '''Update a specific row in the database (specific columns only)
    '''</summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intID As Integer, ByVal ParamArray aspParams() As SqlParameter)
        ' This is the column-list update inside stTransaction, with the same rules for parameter
        ' names and parameter ownership.
        Using toTrace As New TraceObject
            Try
                ' Create the SQL
                Dim aList As New List(Of String)
                ' Process parameters
                For Each spParam As SqlParameter In aspParams
                    ' Check if the parameter starts with @
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Add col = @col
                    aList.Add("[" & spParam.ParameterName.TrimStart(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                ' Create command text
                Dim strSQL As String = "UPDATE [PosMarkdownBarcodes] SET " & String.Join(", ", aList.ToArray()) & " WHERE [ID] = @ID"
                ' Execute the SQL
                Using sqlcCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Set SQL timeout
                    sqlcCommand.CommandTimeout = 60
                    ' Add SQL parameters
                    sqlcCommand.Parameters.Add("@ID", SqlDbType.Int).Value = intID

                    ' Add SET parameters.
                    sqlcCommand.Parameters.AddRange(aspParams)

                    ' Run the SQL
                    sqlcCommand.ExecuteNonQuery()
                End Using
            Catch ex As ThreadAbortException
                toTrace.Exception(ex)
                ' rethrow
                Throw
            Catch ex As Exception
                ' Log any errors with stack trace
                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Update: Error updating record in table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Get the first row from the database
    ''' </summary>
    ''' <returns></returns>
    Friend Shared Function GetDataRow() As clsDrPosMarkdownBarcodes
        ' Returns Nothing when the table is empty. With no ORDER BY, the row returned is whichever
        ' one the server sends first. This opens its own connection from g_strConnectionString, so
        ' it takes no part in a caller's connection or transaction.
        Using toTrace As New TraceObject
            Try
                ' Create the SQL
                Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"
                ' The value to return
                Dim rValue As clsDrPosMarkdownBarcodes = Nothing
                ' Create command
                Using sqlcConnection As New SqlConnection(g_strConnectionString)
                    sqlcConnection.Open()

                    Using sqlcCommand As New SqlCommand(strSQL, sqlcConnection)
                        ' Set SQL timeout
                        sqlcCommand.CommandTimeout = 60
                        ' Execute
                        Using sdaAdapter As New SqlDataAdapter(sqlcCommand)
                            ' Create the data set
                            Using dt As New clsDtPosMarkdownBarcodes
                                ' Load the table
                                sdaAdapter.Fill(dt)
                                ' Get the list as a result
                                If dt.Rows.Count > 0 Then rValue = dt.Rows(0)
                            End Using
                        End Using
                    End Using

                    sqlcConnection.Close()
                End Using
                ' Return value
                Return rValue
            Catch ex As ThreadAbortException
                toTrace.Exception(ex)
                ' rethrow
                Throw
            Catch ex As Exception
                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataRow: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get a specific row from the database using the @WHERE@ clause. ie ("MyCol1 = @MyCol1 AND MyCol2 = @MyCol2")
    ''' </summary>
    ''' <returns></returns>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrPosMarkdownBarcodes
        ' Each parameter adds "[col] = @col", and the conditions are joined with AND. For example,
        ' "@Barcode" and "@Enabled" give "WHERE [Barcode] = @Barcode AND [Enabled] = @Enabled".
        Using toTrace As New TraceObject
            Try
                ' Create the SQL
                Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"
                ' Build where clause from parameters
                Dim aList As New List(Of String)
                ' Process parameters
                For Each spParam As SqlParameter In aspParams
                    ' Check if the parameter starts with @
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Add col = @col
                    aList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                ' Add where
                If aList.Count > 0 Then strSQL &= " WHERE " & Join(aList.ToArray, " AND ")

                ' The value to return
                Dim rValue As clsDrPosMarkdownBarcodes = Nothing
                ' Create command
                Using sqlcConnection As New SqlConnection(g_strConnectionString)
                    sqlcConnection.Open()

                    Using sqlcCommand As New SqlCommand(strSQL, sqlcConnection)
                        ' Set SQL timeout
                        sqlcCommand.CommandTimeout = 60
                        ' Add parameters
                        sqlcCommand.Parameters.AddRange(aspParams)
                        ' Execute
                        Using sdaAdapter As New SqlDataAdapter(sqlcCommand)
                            ' Create the data set
                            Using dt As New clsDtPosMarkdownBarcodes
                                ' Load the table
                                sdaAdapter.Fill(dt)
                                ' Get the list as a result
                                If dt.Rows.Count > 0 Then rValue = dt.Rows(0)
                            End Using
                        End Using
                    End Using

                    sqlcConnection.Close()
                End Using
                ' Return value
                Return rValue
            Catch ex As ThreadAbortException
                toTrace.Exception(ex)
                ' rethrow
                Throw
            Catch ex As Exception
                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataRow: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get a specific row from the database using the @WHERE@ clause. ie ("MyCol1 = @MyCol1 AND MyCol2 Like @MyCol2")
    ''' </summary>
    ''' <param name="aspParams"></param>
    ''' <returns></returns>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDrPosMarkdownBarcodes
        ' Builds the same WHERE clause as GetDataRow, except that string values use LIKE. Only the
        ' first row found is returned, or Nothing when there is none.
        Using toTrace As New TraceObject
            Try
                ' Create the SQL
                Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"
                ' Build where clause from parameters
                Dim aList As New List(Of String)
                ' Process parameters
                For Each spParam As SqlParameter In aspParams
                    ' Check if the parameter starts with @
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Check if the parameter is a string
                    If TypeOf spParam.Value Is String Then
                        ' Add col LIKE @col
                        aList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Add col = @col
                        aList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' Add where
                If aList.Count > 0 Then strSQL &= " WHERE " & Join(aList.ToArray, " AND ")

                ' The value to return
                Dim rValue As clsDrPosMarkdownBarcodes = Nothing
                ' Create command
                Using sqlcConnection As New SqlConnection(g_strConnectionString)
                    sqlcConnection.Open()

                    Using sqlcCommand As New SqlCommand(strSQL, sqlcConnection)
                        ' Set SQL timeout
                        sqlcCommand.CommandTimeout = 60
                        ' Add parameters
                        sqlcCommand.Parameters.AddRange(aspParams)
                        ' Execute
                        Using sdaAdapter As New SqlDataAdapter(sqlcCommand)
                            ' Create the data set
                            Using dt As New clsDtPosMarkdownBarcodes
                                ' Load the table
                                sdaAdapter.Fill(dt)
                                ' Get the list as a result
                                If dt.Rows.Count > 0 Then rValue = dt.Rows(0)
                            End Using
                        End Using
                    End Using

                    sqlcConnection.Close()
                End Using
                ' Return value
                Return rValue
            Catch ex As ThreadAbortException
                toTrace.Exception(ex)
                ' rethrow
                Throw
            Catch ex As Exception
                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataRow: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get a specific row from the database
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal intID As Integer) As clsDrPosMarkdownBarcodes
        ' Returns Nothing when no row has this ID; otherwise it returns the first row the server
        ' sends.
        Using toTrace As New TraceObject
            Try
                ' Create the SQL
                Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes] WHERE [ID] = @ID"
                ' The value to return
                Dim rValue As clsDrPosMarkdownBarcodes = Nothing
                ' Create command
                Using sqlcConnection As New SqlConnection(g_strConnectionString)
                    sqlcConnection.Open()

                    Using sqlcCommand As New SqlCommand(strSQL, sqlcConnection)
                        ' Set SQL timeout
                        sqlcCommand.CommandTimeout = 60
                        ' Add parameter
                        sqlcCommand.Parameters.AddWithValue("@ID", intID)
                        ' Execute
                        Using sdaAdapter As New SqlDataAdapter(sqlcCommand)
                            ' Create the data set
                            Using dt As New clsDtPosMarkdownBarcodes
                                ' Load the table
                                sdaAdapter.Fill(dt)
                                ' Get the list as a result
                                If dt.Rows.Count > 0 Then rValue = dt.Rows(0)
                            End Using
                        End Using
                    End Using

                    sqlcConnection.Close()
                End Using
                ' Return value
                Return rValue
            Catch ex As ThreadAbortException
                toTrace.Exception(ex)
                ' rethrow
                Throw
            Catch ex As Exception
                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataRow: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get all records from the database.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtPosMarkdownBarcodes
        ' On success this always returns a table, empty when the database table has no rows, and
        ' never Nothing.
        Using toTrace As New TraceObject
            Try
                ' Create the SQL
                Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"
                ' The value to return
                Dim dt As clsDtPosMarkdownBarcodes = Nothing
                ' Create the data set
                Using sqlcConnection As New SqlConnection(g_strConnectionString)
                    sqlcConnection.Open()

                    ' Create command
                    Using sqlcCommand As New SqlCommand(strSQL, sqlcConnection)
                        ' Set SQL timeout
                        sqlcCommand.CommandTimeout = 60
                        ' Execute
                        Using sdaAdapter As New SqlDataAdapter(sqlcCommand)
                            ' Create the data set
                            dt = New clsDtPosMarkdownBarcodes
                            ' Load the table
                            sdaAdapter.Fill(dt)
                        End Using
                    End Using

                    sqlcConnection.Close()
                End Using
                ' Return data set
                Return dt
            Catch ex As ThreadAbortException
                toTrace.Exception(ex)
                ' rethrow
                Throw
            Catch ex As Exception
                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataTable: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get all records from the database sorted by the specified order.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtPosMarkdownBarcodes
        Using toTrace As New TraceObject
            Try
                ' Create the SQL
                Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' The value to return
                Dim dt As clsDtPosMarkdownBarcodes = Nothing
                ' Create the data set
                Using sqlcConnection As New SqlConnection(g_strConnectionString)
                    sqlcConnection.Open()

                    ' Create command
                    Using sqlcCommand As New SqlCommand(strSQL, sqlcConnection)
                        ' Set SQL timeout
                        sqlcCommand.CommandTimeout = 60
                        ' Execute
                        Using sdaAdapter As New SqlDataAdapter(sqlcCommand)
                            ' Create the data set
                            dt = New clsDtPosMarkdownBarcodes
                            ' Load the table
                            sdaAdapter.Fill(dt)
                        End Using
                    End Using

                    sqlcConnection.Close()
                End Using
                ' Return data set
                Return dt
            Catch ex As ThreadAbortException
                toTrace.Exception(ex)
                ' rethrow
                Throw
            Catch ex As Exception
                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataTable: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get the matching records from the database.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDtPosMarkdownBarcodes
        ' Returns every matching row, or an empty table when nothing matches. With no parameters
        ' it returns the whole table.
        Using toTrace As New TraceObject
            Try
                ' Create the SQL
                Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"
                ' Build where clause from parameters
                Dim aList As New List(Of String)
                ' Process parameters
                For Each spParam As SqlParameter In aspParams
                    ' Check if the parameter starts with @
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Add col = @col
                    aList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                ' Add where
                If aList.Count > 0 Then strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
                ' The value to return
                Dim dt As clsDtPosMarkdownBarcodes = Nothing
                ' Create the data set
                Using sqlcConnection As New SqlConnection(g_strConnectionString)
                    sqlcConnection.Open()

                    ' Create command
                    Using sqlcCommand As New SqlCommand(strSQL, sqlcConnection)
                        ' Set SQL timeout
                        sqlcCommand.CommandTimeout = 60
                        ' Add parameters
                        sqlcCommand.Parameters.AddRange(aspParams)
                        ' Execute
                        Using sdaAdapter As New SqlDataAdapter(sqlcCommand)
                            ' Create the data set
                            dt = New clsDtPosMarkdownBarcodes
                            ' Load the table
                            sdaAdapter.Fill(dt)
                        End Using
                    End Using

                    sqlcConnection.Close()
                End Using
                ' Return data set
                Return dt
            Catch ex As ThreadAbortException
                toTrace.Exception(ex)
                ' rethrow
                Throw
            Catch ex As Exception
                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataTable: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get the matching records from the database sorted by the specified order.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosMarkdownBarcodes
        ' Returns the matching rows in the given order. With no parameters every row is returned,
        ' sorted.
        Using toTrace As New TraceObject
            Try
                ' Create the SQL
                Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"

                ' Build where clause from parameters
                Dim aList As New List(Of String)
                ' Process parameters
                For Each spParam As SqlParameter In aspParams
                    ' Check if the parameter starts with @
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Add col = @col
                    aList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                ' Add where
                If aList.Count > 0 Then strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
                ' Add sort expression
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' The value to return
                Dim dt As clsDtPosMarkdownBarcodes = Nothing
                ' Create the data set
                Using sqlcConnection As New SqlConnection(g_strConnectionString)
                    sqlcConnection.Open()

                    ' Create command
                    Using sqlcCommand As New SqlCommand(strSQL, sqlcConnection)
                        ' Set SQL timeout
                        sqlcCommand.CommandTimeout = 60
                        ' Add parameters
                        sqlcCommand.Parameters.AddRange(aspParams)
                        ' Execute
                        Using sdaAdapter As New SqlDataAdapter(sqlcCommand)
                            ' Create the data set
                            dt = New clsDtPosMarkdownBarcodes
                            ' Load the table
                            sdaAdapter.Fill(dt)
                        End Using
                    End Using

                    sqlcConnection.Close()
                End Using
                ' Return data set
                Return dt
            Catch ex As ThreadAbortException
                toTrace.Exception(ex)
                ' rethrow
                Throw
            Catch ex As Exception
                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataTable: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function
#End Region
End Class
