Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosLoyaltyCards
#Region "Partial Public Methods"
    ''' <summary>
    ''' Gets Datatable with PosLoyaltyCards records using specified search criteria, sorted
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyCards
        ' Builds an equality filter from the parameters, joins the parts with AND, then appends
        ' the caller's sort. With no parameters the WHERE clause is left out and every row comes
        ' back, sorted. Zero matches give an empty table, not Nothing.
        Using objTrace As New TraceObject()
            Dim objDT As clsDtPosLoyaltyCards
            Try
                ' Make list of parameters
                Dim lstStringParts As New List(Of String)

                ' Fill matches result columns to the typed table by name, so a column renamed or
                ' dropped here stops filling the matching typed column. The same list is repeated
                ' in every method of this class.
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

                ' These same SqlParameter objects are later added to the command's collection. A
                ' SqlParameter can belong to only one collection, and disposing the command does
                ' not release it, so each call needs newly created parameters.
                For Each spParam As SqlParameter In aspParams
                    ' The parameter name both binds the value and names the column, so a name
                    ' without '@' is rejected here. The throw is inside the Try, so the caller
                    ' receives it wrapped by the general handler below.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim removes '@' only from the ends, so the rest of the name must match a
                    ' column exactly. For example, "@CustomerID" gives "[CustomerID] =
                    ' @CustomerID". A name that is not a column fails when the query runs, not
                    ' here.
                    lstStringParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Place parameter List into Where clause, if any parameters exists
                If lstStringParts.Count > 0 Then
                    ' Two parameters give "WHERE [CardNumber] = @CardNumber AND [CardActive] =
                    ' @CardActive". There is no OR form.
                    strSQL &= " WHERE " & String.Join(" AND ", lstStringParts.ToArray)
                End If

                ' strOrderBy is appended verbatim after the WHERE clause, so it must be a valid
                ' ORDER BY list such as "[CardNumber] DESC".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Create new SQL connection object
                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' Open database connection
                    objConnection.Open()

                    ' Create new SQL command object
                    Using objCommand As New SqlClient.SqlCommand(strSQL, objConnection)
                        ' Make sure the CommandTimeout is set to 60 seconds
                        objCommand.CommandTimeout = 60

                        ' Add parameters if any
                        objCommand.Parameters.AddRange(aspParams)

                        ' Create new DataAdaptor from command object
                        Using objDBADaptor As New SqlClient.SqlDataAdapter(objCommand)
                            ' Create typed datatable
                            objDT = New clsDtPosLoyaltyCards()
                            ' Fill datatable
                            objDBADaptor.Fill(objDT)
                        End Using
                    End Using

                    ' Close database connection
                    objConnection.Close()
                End Using


            Catch ex As Threading.ThreadAbortException
                ' ThreadAbortException is caught first so it is logged and rethrown with its own
                ' type, not wrapped. The runtime raises the abort again at the end of any handler
                ' anyway.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ' Any other failure is logged, then wrapped with the table name, and the original
                ' stays in InnerException. That covers connection, bad column name, bad sort text,
                ' or the '@' check above. Because both handlers rethrow, the return below is
                ' reached only after a completed fill.
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataTable: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex) ' Unhandled exceptions are rethrown.
            End Try
            ' Return datatable
            Return objDT
        End Using
    End Function
    ''' <summary>
    ''' Gets Datatable with PosLoyaltyCards records using specified search criteria with LIKE comparison on strings
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyCards
        ' Same filter building as the equality version, but String values are compared with LIKE
        ' and every other value with =. No sort is applied, so row order is whatever SQL Server
        ' returns.
        Using objTrace As New TraceObject()
            Dim objDT As clsDtPosLoyaltyCards
            Try
                ' Make list of parameters
                Dim lstStringParts As New List(Of String)

                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The test looks at the runtime type of Value, not at SqlDbType. The caller
                    ' supplies any wildcards: "12%" on @CardNumber matches numbers starting with
                    ' 12, while "12" with no wildcard matches only that exact text.
                    If TypeOf spParam.Value Is String Then
                        lstStringParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Non-string values, such as a Boolean for @CardActive or a Guid for
                        ' @CustomerID, are compared with equality. DBNull.Value is not a String
                        ' and lands here, and with default ANSI_NULLS an = comparison against NULL
                        ' matches no rows.
                        lstStringParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If

                Next
                ' Place parameter List into Where clause, if any parameters exists
                If lstStringParts.Count > 0 Then
                    ' String and non-string conditions mix freely. For example, "%ABC%" on @Notes
                    ' plus True on @CardActive gives "[Notes] LIKE @Notes AND [CardActive] =
                    ' @CardActive".
                    strSQL &= " WHERE " & String.Join(" AND ", lstStringParts.ToArray)
                End If


                ' Create new SQL connection object
                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' Open database connection
                    objConnection.Open()

                    ' Create new SQL command object
                    Using objCommand As New SqlClient.SqlCommand(strSQL, objConnection)
                        ' Make sure the CommandTimeout is set to 60 seconds
                        objCommand.CommandTimeout = 60

                        ' Add parameters if any
                        objCommand.Parameters.AddRange(aspParams)

                        ' Create new DataAdaptor from command object
                        Using objDBADaptor As New SqlClient.SqlDataAdapter(objCommand)
                            ' Create typed datatable
                            objDT = New clsDtPosLoyaltyCards()
                            ' Fill datatable
                            objDBADaptor.Fill(objDT)
                        End Using
                    End Using

                    ' Close database connection
                    objConnection.Close()
                End Using


            Catch ex As Threading.ThreadAbortException
                ' Logged and rethrown unchanged so the abort is not turned into an
                ' ApplicationException.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ' Wrapped the same way as the other GetDataTable variants, so only the stack trace
                ' tells which overload failed.
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataTable: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex) ' Unhandled exceptions are rethrown.
            End Try
            ' Return datatable
            Return objDT
        End Using
    End Function
    ''' <summary>
    ''' Gets Datatable with PosLoyaltyCards records using specified search criteria with LIKE comparison on strings, sorted
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyCards
        ' Combines the LIKE/equality filter of GetDataTableLike with the caller's sort. The same
        ' rules apply: names carry a leading '@', wildcards come from the caller, and no
        ' parameters means all rows.
        Using objTrace As New TraceObject()
            Dim objDT As clsDtPosLoyaltyCards
            Try
                ' Make list of parameters
                Dim lstStringParts As New List(Of String)

                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Only values whose runtime type is String get LIKE. A number stored in a
                    ' string parameter would also be compared with LIKE.
                    If TypeOf spParam.Value Is String Then
                        lstStringParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstStringParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If

                Next
                ' Place parameter List into Where clause, if any parameters exists
                If lstStringParts.Count > 0 Then
                    strSQL &= " WHERE " & String.Join(" AND ", lstStringParts.ToArray)
                End If

                ' ORDER BY must come after the WHERE clause, so this append stays after the filter
                ' is built. strOrderBy has the same requirement as in GetDataTableSort.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)


                ' Create new SQL connection object
                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' Open database connection
                    objConnection.Open()

                    ' Create new SQL command object
                    Using objCommand As New SqlClient.SqlCommand(strSQL, objConnection)
                        ' Make sure the CommandTimeout is set to 60 seconds
                        objCommand.CommandTimeout = 60

                        ' Add parameters if any
                        objCommand.Parameters.AddRange(aspParams)

                        ' Create new DataAdaptor from command object
                        Using objDBADaptor As New SqlClient.SqlDataAdapter(objCommand)
                            ' Create typed datatable
                            objDT = New clsDtPosLoyaltyCards()
                            ' Fill datatable
                            objDBADaptor.Fill(objDT)
                        End Using
                    End Using

                    ' Close database connection
                    objConnection.Close()
                End Using


            Catch ex As Threading.ThreadAbortException
                ' Logged, then rethrown as-is so the abort keeps its type.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataTable: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex) ' Unhandled exceptions are rethrown.
            End Try
            ' Return datatable
            Return objDT
        End Using
    End Function
    ''' <summary>
    ''' Gets Datatable with records using CardID
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal guidCardID As Guid) As clsDtPosLoyaltyCards
        ' Looks up one card by its CardID. An unknown ID gives an empty table, not Nothing and not
        ' an error.
        Using objTrace As New TraceObject()
            Dim objDT As clsDtPosLoyaltyCards
            Try
                ' The parameter name is fixed here and matched by the AddWithValue call below.
                ' AddWithValue infers UniqueIdentifier from the Guid, so no caller-built
                ' SqlParameter is involved and the shared-parameter rule does not apply.
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards] WHERE [CardID] = @CardID"

                ' Create new SQL connection object
                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' Open database connection
                    objConnection.Open()

                    ' Create new SQL command object
                    Using objCommand As New SqlClient.SqlCommand(strSQL, objConnection)
                        ' Make sure the CommandTimeout is set to 60 seconds
                        objCommand.CommandTimeout = 60

                        ' Add parameter
                        objCommand.Parameters.AddWithValue("@CardID", guidCardID)

                        ' Create new DataAdaptor from command object
                        Using objDBADaptor As New SqlClient.SqlDataAdapter(objCommand)
                            ' Create typed datatable
                            objDT = New clsDtPosLoyaltyCards()
                            ' Fill datatable
                            objDBADaptor.Fill(objDT)
                        End Using
                    End Using

                    ' Close database connection
                    objConnection.Close()
                End Using


            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' The message text is shared with the other GetDataTable overloads.
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataTable: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex) ' Unhandled exceptions are rethrown.
            End Try
            ' Return datatable
            Return objDT
        End Using
    End Function
    ''' <summary>
    ''' Gets Datatable with records using CardID, sorted
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal guidCardID As Guid) As clsDtPosLoyaltyCards
        ' Same single-ID lookup as GetDataTable(Guid), with the caller's sort appended.
        Using objTrace As New TraceObject()
            Dim objDT As clsDtPosLoyaltyCards
            Try
                ' strOrderBy follows the fixed WHERE clause verbatim. It must be a valid ORDER BY
                ' list.
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards] WHERE [CardID] = @CardID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Create new SQL connection object
                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' Open database connection
                    objConnection.Open()

                    ' Create new SQL command object
                    Using objCommand As New SqlClient.SqlCommand(strSQL, objConnection)
                        ' Make sure the CommandTimeout is set to 60 seconds
                        objCommand.CommandTimeout = 60

                        ' Add parameter
                        objCommand.Parameters.AddWithValue("@CardID", guidCardID)

                        ' Create new DataAdaptor from command object
                        Using objDBADaptor As New SqlClient.SqlDataAdapter(objCommand)
                            ' Create typed datatable
                            objDT = New clsDtPosLoyaltyCards()
                            ' Fill datatable
                            objDBADaptor.Fill(objDT)
                        End Using
                    End Using

                    ' Close database connection
                    objConnection.Close()
                End Using


            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataTable: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex) ' Unhandled exceptions are rethrown.
            End Try
            ' Return datatable
            Return objDT
        End Using
    End Function


#End Region

#Region "Select Methods returning DataSets"

    ''' <summary>
    ''' Gets DataSet with all records from table 'PosLoyaltyCards'
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsPosLoyaltyCards
        ' Reads the whole table with no filter, so the row count is bounded only by the table. The
        ' 60-second timeout covers the read. Rows are filled into the table named
        ' "PosLoyaltyCards"; if the typed dataset has a table by that name the rows land in it,
        ' otherwise Fill creates a new one.
        Using objTrace As New TraceObject()
            Dim objDS As clsDsPosLoyaltyCards
            Try

                ' Fill maps these columns by name to the typed table inside clsDsPosLoyaltyCards.
                ' A column renamed here no longer fills its typed counterpart.
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

                ' Create new SQL connection object
                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' Open database connection
                    objConnection.Open()

                    ' Create new SQL command object
                    Using objCommand As New SqlClient.SqlCommand(strSQL, objConnection)
                        ' Make sure the CommandTimeout is set to 60 seconds
                        objCommand.CommandTimeout = 60

                        ' Create new DataAdaptor from command object
                        Using objDBADaptor As New SqlClient.SqlDataAdapter(objCommand)
                            ' Create typed dataset
                            objDS = New clsDsPosLoyaltyCards()
                            ' Fill dataset
                            objDBADaptor.Fill(objDS, "PosLoyaltyCards")
                        End Using
                    End Using

                    ' Close database connection
                    objConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' The message names GetDataSet for every overload in this region, so only the
                ' stack trace tells which one failed.
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataSet: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex) ' Unhandled exceptions are rethrown.
            End Try
            ' Return dataset
            Return objDS
        End Using
    End Function
    ''' <summary>
    ''' Gets DataSet with all records from table 'PosLoyaltyCards', sorted
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsPosLoyaltyCards
        ' Reads the whole table with the caller's sort appended.
        Using objTrace As New TraceObject()
            Dim objDS As clsDsPosLoyaltyCards
            Try

                ' strOrderBy is the only variable part of this statement and is appended as-is. It
                ' must be a valid ORDER BY list such as "[CardIssuedDate] DESC".
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Create new SQL connection object
                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' Open database connection
                    objConnection.Open()

                    ' Create new SQL command object
                    Using objCommand As New SqlClient.SqlCommand(strSQL, objConnection)
                        ' Make sure the CommandTimeout is set to 60 seconds
                        objCommand.CommandTimeout = 60

                        ' Create new DataAdaptor from command object
                        Using objDBADaptor As New SqlClient.SqlDataAdapter(objCommand)
                            ' Create typed dataset
                            objDS = New clsDsPosLoyaltyCards()
                            ' Fill dataset
                            objDBADaptor.Fill(objDS, "PosLoyaltyCards")
                        End Using
                    End Using

                    ' Close database connection
                    objConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataSet: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex) ' Unhandled exceptions are rethrown.
            End Try
            ' Return dataset
            Return objDS
        End Using
    End Function
    ''' <summary>
    ''' Gets DataSet with PosLoyaltyCards records using specified search criteria
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyCards
        ' Dataset form of the equality filter. Each parameter name, less its '@', names a column,
        ' and the conditions are ANDed. With no parameters all rows are returned.
        Using objTrace As New TraceObject()
            Dim objDS As clsDsPosLoyaltyCards
            Try
                ' Make list of parameters
                Dim lstStringParts As New List(Of String)

                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

                ' As in GetDataTableSort, these parameters are added to the command below. They
                ' must not already belong to another command's collection, so the caller creates
                ' new ones for each call.
                For Each spParam As SqlParameter In aspParams
                    ' The check runs inside the Try, so a missing '@' reaches the caller wrapped
                    ' in ApplicationException.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' For example, "@CardActive" with True gives "[CardActive] = @CardActive".
                    lstStringParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Place parameter List into Where clause, if any parameters exists
                If lstStringParts.Count > 0 Then
                    strSQL &= " WHERE " & String.Join(" AND ", lstStringParts.ToArray)
                End If


                ' Create new SQL connection object
                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' Open database connection
                    objConnection.Open()

                    ' Create new SQL command object
                    Using objCommand As New SqlClient.SqlCommand(strSQL, objConnection)
                        ' Make sure the CommandTimeout is set to 60 seconds
                        objCommand.CommandTimeout = 60

                        ' Add parameters if any
                        objCommand.Parameters.AddRange(aspParams)

                        ' Create new DataAdaptor from command object
                        Using objDBADaptor As New SqlClient.SqlDataAdapter(objCommand)
                            ' Create typed dataset
                            objDS = New clsDsPosLoyaltyCards()
                            ' Fill dataset
                            objDBADaptor.Fill(objDS, "PosLoyaltyCards")
                        End Using
                    End Using

                    ' Close database connection
                    objConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataSet: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex) ' Unhandled exceptions are rethrown.
            End Try
            ' Return dataset
            Return objDS
        End Using
    End Function
    ''' <summary>
    ''' Gets DataSet with PosLoyaltyCards records using specified search criteria, sorted
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyCards
        ' Dataset form of the sorted equality filter. The WHERE clause is built first and the
        ' ORDER BY is appended after it.
        Using objTrace As New TraceObject()
            Dim objDS As clsDsPosLoyaltyCards
            Try
                ' Make list of parameters
                Dim lstStringParts As New List(Of String)

                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstStringParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Place parameter List into Where clause, if any parameters exists
                If lstStringParts.Count > 0 Then
                    strSQL &= " WHERE " & String.Join(" AND ", lstStringParts.ToArray)
                End If

                ' strOrderBy must be a valid ORDER BY list.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Create new SQL connection object
                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' Open database connection
                    objConnection.Open()

                    ' Create new SQL command object
                    Using objCommand As New SqlClient.SqlCommand(strSQL, objConnection)
                        ' Make sure the CommandTimeout is set to 60 seconds
                        objCommand.CommandTimeout = 60

                        ' Add parameters if any
                        objCommand.Parameters.AddRange(aspParams)

                        ' Create new DataAdaptor from command object
                        Using objDBADaptor As New SqlClient.SqlDataAdapter(objCommand)
                            ' Create typed dataset
                            objDS = New clsDsPosLoyaltyCards()
                            ' Fill dataset
                            objDBADaptor.Fill(objDS, "PosLoyaltyCards")
                        End Using
                    End Using

                    ' Close database connection
                    objConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataSet: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex) ' Unhandled exceptions are rethrown.
            End Try
            ' Return dataset
            Return objDS
        End Using
    End Function
    ''' <summary>
    ''' Gets DataSet with PosLoyaltyCards records using specified search criteria with LIKE comparison on strings
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyCards
        ' Dataset form of the LIKE filter. String values use LIKE with caller-supplied wildcards,
        ' and every other value uses equality.
        Using objTrace As New TraceObject()
            Dim objDS As clsDsPosLoyaltyCards
            Try
                ' Make list of parameters
                Dim lstStringParts As New List(Of String)

                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The decision follows the runtime type of Value. DBNull.Value takes the =
                    ' branch and, with default ANSI_NULLS, matches nothing.
                    If TypeOf spParam.Value Is String Then
                        ' Without a wildcard, LIKE behaves as an exact match. For example, "ABC"
                        ' finds only "ABC", while "ABC%" also finds "ABC123".
                        lstStringParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstStringParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If

                Next
                ' Place parameter List into Where clause, if any parameters exists
                If lstStringParts.Count > 0 Then
                    strSQL &= " WHERE " & String.Join(" AND ", lstStringParts.ToArray)
                End If


                ' Create new SQL connection object
                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' Open database connection
                    objConnection.Open()

                    ' Create new SQL command object
                    Using objCommand As New SqlClient.SqlCommand(strSQL, objConnection)
                        ' Make sure the CommandTimeout is set to 60 seconds
                        objCommand.CommandTimeout = 60

                        ' Add parameters if any
                        objCommand.Parameters.AddRange(aspParams)

                        ' Create new DataAdaptor from command object
                        Using objDBADaptor As New SqlClient.SqlDataAdapter(objCommand)
                            ' Create typed dataset
                            objDS = New clsDsPosLoyaltyCards()
                            ' Fill dataset
                            objDBADaptor.Fill(objDS, "PosLoyaltyCards")
                        End Using
                    End Using

                    ' Close database connection
                    objConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataSet: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex) ' Unhandled exceptions are rethrown.
            End Try
            ' Return dataset
            Return objDS
        End Using
    End Function
    ''' <summary>
    ''' Gets DataSet with PosLoyaltyCards records using specified search criteria with LIKE comparison on strings, sorted
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyCards
        ' Dataset form of the sorted LIKE filter, combining GetDataSetLike with the caller's sort.
        Using objTrace As New TraceObject()
            Dim objDS As clsDsPosLoyaltyCards
            Try
                ' Make list of parameters
                Dim lstStringParts As New List(Of String)

                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        lstStringParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstStringParts.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If

                Next
                ' Place parameter List into Where clause, if any parameters exists
                If lstStringParts.Count > 0 Then
                    strSQL &= " WHERE " & String.Join(" AND ", lstStringParts.ToArray)
                End If

                ' Appended after the WHERE clause; strOrderBy has the same requirement as the
                ' other sorted overloads.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Create new SQL connection object
                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' Open database connection
                    objConnection.Open()

                    ' Create new SQL command object
                    Using objCommand As New SqlClient.SqlCommand(strSQL, objConnection)
                        ' Make sure the CommandTimeout is set to 60 seconds
                        objCommand.CommandTimeout = 60

                        ' Add parameters if any
                        objCommand.Parameters.AddRange(aspParams)

                        ' Create new DataAdaptor from command object
                        Using objDBADaptor As New SqlClient.SqlDataAdapter(objCommand)
                            ' Create typed dataset
                            objDS = New clsDsPosLoyaltyCards()
                            ' Fill dataset
                            objDBADaptor.Fill(objDS, "PosLoyaltyCards")
                        End Using
                    End Using

                    ' Close database connection
                    objConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataSet: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex) ' Unhandled exceptions are rethrown.
            End Try
            ' Return dataset
            Return objDS
        End Using
    End Function
    ''' <summary>
    ''' Gets DataSet with records using CardID
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal guidCardID As Guid) As clsDsPosLoyaltyCards
        ' Dataset form of the single-card lookup. An unknown CardID leaves the "PosLoyaltyCards"
        ' table empty; no error is raised.
        Using objTrace As New TraceObject()
            Dim objDS As clsDsPosLoyaltyCards
            Try
                ' @CardID here must match the name passed to AddWithValue below.
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards] WHERE [CardID] = @CardID"

                ' Create new SQL connection object
                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' Open database connection
                    objConnection.Open()

                    ' Create new SQL command object
                    Using objCommand As New SqlClient.SqlCommand(strSQL, objConnection)
                        ' Make sure the CommandTimeout is set to 60 seconds
                        objCommand.CommandTimeout = 60

                        ' Add parameter
                        objCommand.Parameters.AddWithValue("@CardID", guidCardID)

                        ' Create new DataAdaptor from command object
                        Using objDBADaptor As New SqlClient.SqlDataAdapter(objCommand)
                            ' Create typed dataset
                            objDS = New clsDsPosLoyaltyCards()
                            ' Fill dataset
                            objDBADaptor.Fill(objDS, "PosLoyaltyCards")
                        End Using
                    End Using

                    ' Close database connection
                    objConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataSet: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex) ' Unhandled exceptions are rethrown.
            End Try
            ' Return dataset
            Return objDS
        End Using
    End Function
    ''' <summary>
    ''' Gets DataSet with records using CardID, sorted
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal guidCardID As Guid) As clsDsPosLoyaltyCards
        ' Single-card lookup with the caller's sort.
        Using objTrace As New TraceObject()
            Dim objDS As clsDsPosLoyaltyCards
            Try
                ' strOrderBy follows the fixed WHERE clause and must be a valid ORDER BY list.
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards] WHERE [CardID] = @CardID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Create new SQL connection object
                Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' Open database connection
                    objConnection.Open()

                    ' Create new SQL command object
                    Using objCommand As New SqlClient.SqlCommand(strSQL, objConnection)
                        ' Make sure the CommandTimeout is set to 60 seconds
                        objCommand.CommandTimeout = 60

                        ' Add parameter
                        objCommand.Parameters.AddWithValue("@CardID", guidCardID)

                        ' Create new DataAdaptor from command object
                        Using objDBADaptor As New SqlClient.SqlDataAdapter(objCommand)
                            ' Create typed dataset
                            objDS = New clsDsPosLoyaltyCards()
                            ' Fill dataset
                            objDBADaptor.Fill(objDS, "PosLoyaltyCards")
                        End Using
                    End Using

                    ' Close database connection
                    objConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataSet: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex) ' Unhandled exceptions are rethrown.
            End Try
            ' Return dataset
            Return objDS
        End Using
    End Function
#End Region

End Class
