' Reads and updates rows of the SQL Server table ProductType through ADO.NET. Each read method
' opens its own connection from g_strConnectionString and runs one SELECT of the same six columns.
' That SELECT can take a WHERE clause built from SqlParameter names and a raw ORDER BY text. A
' SqlDataAdapter fills a new clsDtProductType or clsDsProductType, and the method returns either
' that whole result or its first row cast to clsDrProductType. Update instead runs on a connection
' and transaction the caller owns. Every method runs inside a modPerformance.TraceObject scope,
' reports failures to it, and rethrows them wrapped in an ApplicationException, except
' ThreadAbortException, which is rethrown as is.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductType

    ' ==================================================================================
    '	Start of Manually editable section
    ' ==================================================================================

    '	Any code inserted in this region will be preserved.


    ' ==================================================================================
    '	End of Manually editable section
    ' ==================================================================================

#Region "Data Access Methods"

    ''' <summary>
    ''' Sets the columns named by aspParams on the row whose fldProductTypeID equals
    ''' intfldProductTypeID. Each parameter name, minus its leading '@', is taken as the column
    ''' name, so the caller's parameter names must be the exact column names of ProductType.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intfldProductTypeID As Integer, ByVal ParamArray aspParams() As SqlParameter)
        ' The TraceObject scope covers the whole method and is disposed by Using even when an
        ' exception leaves it. Its Exception method is called with each failure before that
        ' failure is rethrown.
        Using clsPerformance As New modPerformance.TraceObject
            Dim strCommand As String
            Dim strParamList As New List(Of String)

            Try
                ' Build strCommand
                For Each spParam As SqlParameter In aspParams
                    ' The parameter name is spliced into the SQL text as a column name, so a name
                    ' without '@' is rejected here. This ApplicationException is thrown inside the
                    ' Try, so the general Catch below catches it and wraps it again, and the
                    ' caller sees it as InnerException.
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' TrimStart removes only leading '@' characters, so "@fldProductTypeOrder"
                        ' becomes the fragment "[fldProductTypeOrder] = @fldProductTypeOrder".
                        strParamList.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' For example, @fldProductTypeDescription and @fldProductTypeActive give "UPDATE
                ' [ProductType] SET [fldProductTypeDescription] = @fldProductTypeDescription,
                ' [fldProductTypeActive] = @fldProductTypeActive WHERE [fldProductTypeID] =
                ' @fldProductTypeID". Fragments are joined in the order the parameters were
                ' passed.
                strCommand = "UPDATE [ProductType] SET " & String.Join(", ", strParamList.ToArray) & _
                                    " WHERE [fldProductTypeID] = @fldProductTypeID"

                ' Open the connection and execute.
                ' - Note: We already have a connection so we just use it and allow the caller to close it.
                Using cmdToExecute As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction)
                    ' scConnection must already be open, and stTransaction must be the transaction
                    ' active on it, or Nothing when there is none. The command runs inside that
                    ' transaction, so the change commits or rolls back with the caller's other
                    ' work. The 60-second timeout replaces the SqlCommand default of 30.
                    cmdToExecute.CommandTimeout = 60
                    ' Add the WHERE parameter.
                    cmdToExecute.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
                    ' Add the parameters.
                    cmdToExecute.Parameters.AddRange(aspParams)
                    ' Execute.
                    cmdToExecute.ExecuteNonQuery()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                ' Throw with no operand rethrows the same exception with its stack trace intact. A
                ' ThreadAbortException is re-raised by the runtime at the end of a Catch anyway,
                ' so it is not wrapped like other errors.
                clsPerformance.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerformance.Exception(ex)
                ' Any other failure, such as a SQL error, an unknown column name or the '@' check
                ' above, becomes an ApplicationException naming this method and table. The
                ' original exception is kept as InnerException.
                Throw New System.ApplicationException("clsDbProductType.Update: Error updating record in table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Returns the first row of an unfiltered SELECT of the whole table, or Nothing when the table
    ''' is empty. With no ORDER BY, which row comes first is left to SQL Server.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrProductType
        Using clsPerformance As New modPerformance.TraceObject
            ' Stays Nothing unless Fill returns at least one row, so an empty result reaches the
            ' caller as Nothing rather than as an error.
            Dim drSelected As clsDrProductType = Nothing
            Dim strSQL As String

            Try
                ' Define the SQL statement to execute.
                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"

                ' Open the connection and execute.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    ' A fresh connection is opened on every call. The nested Using blocks dispose
                    ' the table, adapter, command and connection in reverse order, even when an
                    ' exception is thrown.
                    scConnection.Open()
                    Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                        cmdToExecute.CommandTimeout = 60
                        Using adpToExecute As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                            Using dt As New clsDtProductType
                                ' Fill loads every selected row into dt. Only Rows(0) is kept, and
                                ' that row still belongs to dt.
                                adpToExecute.Fill(dt)
                                ' Only retrieve the first record.
                                If dt.Rows.Count > 0 Then drSelected = DirectCast(dt.Rows(0), clsDrProductType)
                            End Using
                        End Using
                    End Using
                    ' Closes the connection explicitly. The enclosing Using still releases it when
                    ' an exception skips this line.
                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                ' ThreadAbortException passes through unwrapped, as in Update.
                clsPerformance.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerformance.Exception(ex)
                ' Wraps every other failure with this method's name, keeping the original as
                ' InnerException.
                Throw New System.ApplicationException("clsDbProductType.GetDataRow: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try

            ' Reached only on success, because both Catch blocks above rethrow.
            Return drSelected
        End Using
    End Function

    ''' <summary>
    ''' Returns the first row whose columns equal all the given parameters, combined with AND, or
    ''' Nothing when none match. With no parameters there is no WHERE clause, so it returns the
    ''' first row of the whole table, like GetDataRow().
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrProductType
        Using clsPerformance As New modPerformance.TraceObject
            Dim drSelected As clsDrProductType = Nothing
            Dim strCommand As String
            Dim spParam As SqlParameter
            Dim strParamList As New List(Of String)

            Try
                ' Build strCommand
                strCommand = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
                For Each spParam In aspParams
                    ' Same '@' check as in Update. The rejection is wrapped again by the general
                    ' Catch below.
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Trim strips '@' from both ends of the name, so "@fldProductTypeActive"
                        ' gives "[fldProductTypeActive] = @fldProductTypeActive".
                        strParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' Join is the Visual Basic runtime function. For example, @fldProductTypeActive
                ' and @ProductExoGroupID give "... FROM [ProductType] WHERE [fldProductTypeActive]
                ' = @fldProductTypeActive AND [ProductExoGroupID] = @ProductExoGroupID". With no
                ' parameters the statement is left unfiltered.
                If strParamList.Count > 0 Then strCommand = strCommand & " WHERE " & Join(strParamList.ToArray, " AND ")

                ' Open the connection and execute.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdToExecute As SqlCommand = New SqlCommand(strCommand, scConnection)
                        cmdToExecute.CommandTimeout = 60
                        ' The caller's parameter objects are attached to this command, so their
                        ' values travel as typed parameters instead of text. The placeholders
                        ' built above come from these same names, so every placeholder has a
                        ' matching parameter.
                        cmdToExecute.Parameters.AddRange(aspParams)
                        Using adpToExecute As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                            Using dt As New clsDtProductType
                                ' Loads all matching rows, of which only the first is returned
                                ' below.
                                adpToExecute.Fill(dt)
                                ' Only retrieve the first record.
                                If dt.Rows.Count > 0 Then drSelected = DirectCast(dt.Rows(0), clsDrProductType)
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsPerformance.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New System.ApplicationException("clsDbProductType.GetDataRow: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try

            Return drSelected
        End Using
    End Function


    ''' <summary>
    ''' Works like GetDataRow with parameters, except that String-valued parameters are compared
    ''' with LIKE. The caller puts wildcards such as '%' or '_' inside the value itself. A String
    ''' value without wildcards makes LIKE act much like equality.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDrProductType
        Using clsPerformance As New modPerformance.TraceObject
            Dim drSelected As clsDrProductType = Nothing
            Dim strCommand As String
            Dim spParam As SqlParameter
            Dim strParamList As New List(Of String)

            Try
                ' Build strCommand
                strCommand = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' The operator is chosen from the runtime type of Value. "Sub%" for
                        ' @fldProductTypeDescription gives "[fldProductTypeDescription] LIKE
                        ' @fldProductTypeDescription", while an Integer or Boolean value gives
                        ' "=". A Value of Nothing or DBNull.Value is not a String, so it also gets
                        ' "=".
                        If TypeOf spParam.Value Is String Then
                            strParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                        Else
                            strParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                ' Every condition is combined with AND, so a row must satisfy each LIKE and each
                ' equality to be returned.
                If strParamList.Count > 0 Then strCommand = strCommand & " WHERE " & Join(strParamList.ToArray, " AND ")

                ' Open the connection and execute.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdToExecute As SqlCommand = New SqlCommand(strCommand, scConnection)
                        cmdToExecute.CommandTimeout = 60
                        cmdToExecute.Parameters.AddRange(aspParams)
                        Using adpToExecute As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                            Using dt As New clsDtProductType
                                adpToExecute.Fill(dt)
                                ' Only retrieve the first record.
                                If dt.Rows.Count > 0 Then drSelected = DirectCast(dt.Rows(0), clsDrProductType)
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsPerformance.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New System.ApplicationException("clsDbProductType.GetDataRow: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try

            Return drSelected
        End Using
    End Function

    ''' <summary>
    ''' Fetches the row whose fldProductTypeID equals the argument, or Nothing when no such row
    ''' exists.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal intfldProductTypeID As Integer) As clsDrProductType
        Using clsPerformance As New modPerformance.TraceObject
            Dim drSelected As clsDrProductType = Nothing
            Dim strSQL As String

            Try
                ' Define the SQL statement to execute.
                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType] WHERE [fldProductTypeID] = @fldProductTypeID"

                ' Open the connection and execute.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                        cmdToExecute.CommandTimeout = 60
                        ' AddWithValue infers SqlDbType.Int from the Integer argument, the same
                        ' type Update declares explicitly for this parameter.
                        cmdToExecute.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
                        Using adpToExecute As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                            Using dt As New clsDtProductType
                                adpToExecute.Fill(dt)
                                ' Only retrieve the first record.
                                If dt.Rows.Count > 0 Then drSelected = DirectCast(dt.Rows(0), clsDrProductType)
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsPerformance.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New System.ApplicationException("clsDbProductType.GetDataRow: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try

            Return drSelected
        End Using
    End Function

    ''' <summary>
    ''' Returns every row of the table in a new clsDtProductType, in no defined order. An empty
    ''' table gives an empty table, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtProductType
        Using clsPerformance As New modPerformance.TraceObject
            ' Assigned only inside the Try. Every failure path rethrows, so the Return below only
            ' ever sees the table that Fill loaded.
            Dim dt As clsDtProductType
            Dim strSQL As String

            Try
                ' Define the SQL statement to execute.
                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"

                ' Open the connection and execute.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                        cmdToExecute.CommandTimeout = 60
                        Using adpToExecute As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                            ' Created on every call and handed to the caller, so unlike the table
                            ' in GetDataRow it is not disposed here.
                            dt = New clsDtProductType
                            adpToExecute.Fill(dt)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsPerformance.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New System.ApplicationException("clsDbProductType.GetDataTable: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try

            Return dt
        End Using
    End Function

    ''' <summary>
    ''' strOrderBy is appended as raw SQL text after ORDER BY, for example "[fldProductTypeOrder],
    ''' [fldProductTypeDescription]". It is not a parameter, so it must be a valid column list.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtProductType
        Using clsPerformance As New modPerformance.TraceObject
            Dim dt As clsDtProductType
            Dim strSQL As String

            ' An empty or Nothing strOrderBy becomes "ORDER BY (SELECT NULL)". That is valid T-SQL
            ' that imposes no order, so the statement stays well formed without a sort column.
            Try
                ' Define the SQL statement to execute.
                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Open the connection and execute.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                        cmdToExecute.CommandTimeout = 60
                        Using adpToExecute As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                            dt = New clsDtProductType
                            adpToExecute.Fill(dt)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsPerformance.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New System.ApplicationException("clsDbProductType.GetDataTable: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try

            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows whose columns equal every supplied parameter. With no parameters it reads
    ''' the whole table, like GetDataTable().
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDtProductType
        Using clsPerformance As New modPerformance.TraceObject
            Dim strCommand As String
            Dim spParam As SqlParameter
            Dim dt As clsDtProductType
            Dim strParamList As New List(Of String)

            Try
                ' Build strCommand
                strCommand = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
                For Each spParam In aspParams
                    ' Names are checked and turned into "[column] = @column" fragments exactly as
                    ' in GetDataRow with parameters.
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        strParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If strParamList.Count > 0 Then strCommand = strCommand & " WHERE " & Join(strParamList.ToArray, " AND ")

                ' Open the connection and execute.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdToExecute As SqlCommand = New SqlCommand(strCommand, scConnection)
                        cmdToExecute.CommandTimeout = 60
                        ' The values are bound here, after the SQL text has been completed with
                        ' their names.
                        cmdToExecute.Parameters.AddRange(aspParams)
                        Using adpToExecute As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                            dt = New clsDtProductType
                            adpToExecute.Fill(dt)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsPerformance.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New System.ApplicationException("clsDbProductType.GetDataTable: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try

            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Filters the way GetDataTable with parameters does, then sorts by strOrderBy. That text is
    ''' concatenated into the statement, not bound as a parameter.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtProductType
        Using clsPerformance As New modPerformance.TraceObject
            Dim strCommand As String
            Dim spParam As SqlParameter
            Dim dt As clsDtProductType
            Dim strParamList As New List(Of String)

            Try
                ' Build strCommand
                strCommand = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        strParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If strParamList.Count > 0 Then strCommand = strCommand & " WHERE " & Join(strParamList.ToArray, " AND ")
                ' ORDER BY has to follow WHERE in T-SQL, so it is appended last. For example,
                ' "[fldProductTypeOrder]" with @fldProductTypeActive gives "... WHERE
                ' [fldProductTypeActive] = @fldProductTypeActive ORDER BY [fldProductTypeOrder]".
                ' An empty strOrderBy gives "ORDER BY (SELECT NULL)".
                strCommand = strCommand & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Open the connection and execute.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdToExecute As SqlCommand = New SqlCommand(strCommand, scConnection)
                        cmdToExecute.CommandTimeout = 60
                        cmdToExecute.Parameters.AddRange(aspParams)
                        Using adpToExecute As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                            dt = New clsDtProductType
                            adpToExecute.Fill(dt)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsPerformance.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New System.ApplicationException("clsDbProductType.GetDataTable: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try

            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Table counterpart of GetDataRowLike. It returns every row that matches all parameters, using
    ''' LIKE for String values and "=" for all others.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDtProductType
        Using clsPerformance As New modPerformance.TraceObject
            Dim strCommand As String
            Dim spParam As SqlParameter
            Dim dt As clsDtProductType
            Dim strParamList As New List(Of String)

            Try
                ' Build strCommand
                strCommand = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' For example, "%Box%" for @fldProductTypeDescription matches any
                        ' description containing "Box", and an Integer @fldProductTypeOrder must
                        ' match exactly.
                        If TypeOf spParam.Value Is String Then
                            strParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                        Else
                            strParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                If strParamList.Count > 0 Then strCommand = strCommand & " WHERE " & Join(strParamList.ToArray, " AND ")

                ' Open the connection and execute.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdToExecute As SqlCommand = New SqlCommand(strCommand, scConnection)
                        cmdToExecute.CommandTimeout = 60
                        cmdToExecute.Parameters.AddRange(aspParams)
                        Using adpToExecute As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                            dt = New clsDtProductType
                            adpToExecute.Fill(dt)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsPerformance.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New System.ApplicationException("clsDbProductType.GetDataTable: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try

            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE filter of GetDataTableLike with the ORDER BY handling of GetDataTableSort.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtProductType
        Using clsPerformance As New modPerformance.TraceObject
            Dim strCommand As String
            Dim spParam As SqlParameter
            Dim dt As clsDtProductType
            Dim strParamList As New List(Of String)

            Try
                ' Build strCommand
                strCommand = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        If TypeOf spParam.Value Is String Then
                            strParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                        Else
                            strParamList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                If strParamList.Count > 0 Then strCommand = strCommand & " WHERE " & Join(strParamList.ToArray, " AND ")
                ' Appended after any WHERE clause. An empty strOrderBy falls back to "(SELECT
                ' NULL)", so results stay unsorted but the SQL remains valid.
                strCommand = strCommand & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Open the connection and execute.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdToExecute As SqlCommand = New SqlCommand(strCommand, scConnection)
                        cmdToExecute.CommandTimeout = 60
                        cmdToExecute.Parameters.AddRange(aspParams)
                        Using adpToExecute As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                            dt = New clsDtProductType
                            adpToExecute.Fill(dt)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsPerformance.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New System.ApplicationException("clsDbProductType.GetDataTable: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try

            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Returns a table of the rows whose fldProductTypeID equals the argument. When none match the
    ''' table is empty, whereas GetDataRow(Integer) returns Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal intfldProductTypeID As Integer) As clsDtProductType
        Using clsPerformance As New modPerformance.TraceObject
            Dim dt As clsDtProductType
            Dim strSQL As String

            Try
                ' Define the SQL statement to execute.
                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType] WHERE [fldProductTypeID] = @fldProductTypeID"

                ' Open the connection and execute.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                        cmdToExecute.CommandTimeout = 60
                        ' Bound as a parameter, so the key value never becomes part of the SQL
                        ' text.
                        cmdToExecute.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
                        Using adpToExecute As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                            dt = New clsDtProductType
                            adpToExecute.Fill(dt)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsPerformance.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New System.ApplicationException("clsDbProductType.GetDataTable: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try

            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Same key filter as GetDataTable(Integer), with strOrderBy appended as raw sort text after
    ''' the WHERE clause, or "(SELECT NULL)" when it is empty.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal intfldProductTypeID As Integer) As clsDtProductType
        Using clsPerformance As New modPerformance.TraceObject
            Dim dt As clsDtProductType
            Dim strSQL As String

            Try
                ' Define the SQL statement to execute.
                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType] WHERE [fldProductTypeID] = @fldProductTypeID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Open the connection and execute.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                        cmdToExecute.CommandTimeout = 60
                        ' Only the key is parameterised. The sort text was already concatenated
                        ' into strSQL above.
                        cmdToExecute.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
                        Using adpToExecute As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                            dt = New clsDtProductType
                            adpToExecute.Fill(dt)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsPerformance.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerformance.Exception(ex)
                Throw New System.ApplicationException("clsDbProductType.GetDataTable: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try

            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Reads the whole table, unfiltered and unordered, into a new clsDsProductType instead of a
    ''' standalone table.
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsProductType
        Using clsPerformance As New modPerformance.TraceObject
            Dim ds As clsDsProductType
            Dim strSQL As String

            Try
                ' Define the SQL statement to execute.
                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"

                ' Open the connection and execute.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                        cmdToExecute.CommandTimeout = 60
                        Using adpToExecute As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                            ds = New clsDsProductType
                            ' The second argument makes Fill load the rows into the DataSet table
                            ' named "ProductType". Fill creates that table if the DataSet has none
                            ' by that name, so callers must look the rows up under that name.
                            adpToExecute.Fill(ds, "ProductType")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsPerformance.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerformance.Exception(ex)
                ' Failures are wrapped with this method's name, as in the other methods, and the
                ' original is kept as InnerException.
                Throw New System.ApplicationException("clsDbProductType.GetDataSet: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try

            Return ds
        End Using
    End Function

#End Region

End Class
