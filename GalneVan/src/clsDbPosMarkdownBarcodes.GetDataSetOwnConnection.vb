Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosMarkdownBarcodes

    ''' <summary>
    ''' Get Table data from the database (table PosMarkdownBarcodes)
    ''' </summary>
    ''' <param name="aspParams">Filter retrieved rows where field values LIKE (String) or = (Integer) the parameter values. Add parameters by field name (must have same name "@FieldName". ALL parameters are joined by "AND"</param>
    Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlParameter) As clsDtPosMarkdownBarcodes
        ' Builds a WHERE clause from the parameter names, using LIKE for String values and "=" for
        ' the rest. Returns the matching rows in a new typed table.
        Using objTrace As New TraceObject
            Try
                ' Create a list of filter strings for each parameter
                Dim aWhere As New List(Of String)

                Dim strSql As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"
                For Each sp In aspParams
                    ' This check runs inside the Try, so the caller receives it wrapped in the
                    ' ApplicationException from the general handler. No connection has been opened
                    ' at this point.
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    If TypeOf sp.Value Is String Then
                        ' The column name is the parameter name with its '@' removed and any ']'
                        ' doubled, so it stays one bracketed identifier. For example, "@Barcode"
                        ' with value "12%" gives "[Barcode] LIKE @Barcode". Wildcards come only
                        ' from the caller's value, and a string with none behaves as an equality
                        ' test.
                        aWhere.Add("[" & sp.ParameterName.Trim("@"c).Replace("]", "]]") & "] LIKE " & sp.ParameterName)
                    Else
                        ' Every value that is not a String is compared with "=". This includes
                        ' Integer, Boolean, DBNull and Nothing.
                        aWhere.Add("[" & sp.ParameterName.Trim("@"c).Replace("]", "]]") & "] = " & sp.ParameterName)
                    End If
                Next
                ' With no parameters there is no WHERE clause and every row is returned. Clauses
                ' are joined with AND, so each extra parameter narrows the result.
                If aWhere.Count > 0 Then strSql = strSql & " WHERE " & Join(aWhere.ToArray, " AND ")

                Using cn As New SqlConnection(g_strConnectionString)
                    ' The connection is opened before Fill, so Fill leaves it open. The Using
                    ' block still closes it if Fill throws.
                    cn.Open()
                    Using cm As New SqlCommand(strSql, cn)
                        ' Sixty seconds, double the SqlCommand default of 30.
                        cm.CommandTimeout = 60
                        ' Each SqlParameter can belong to only one parameter collection, and
                        ' disposing the command does not release it, so callers must pass new
                        ' parameter objects on every call instead of reusing them.
                        cm.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cm)
                            GetDataTableLike = New clsDtPosMarkdownBarcodes
                            ' If no rows match, the typed table stays empty rather than Nothing.
                            ' The result is assigned before Fill, but on failure the Catch throws,
                            ' so a partly filled table never reaches the caller.
                            da.Fill(GetDataTableLike)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' ThreadAbortException is caught ahead of the general handler so it is traced and
                ' rethrown unchanged, instead of being wrapped in an ApplicationException.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' All other failures, including the '@' check, reach the caller as
                ' ApplicationException with the original exception as InnerException.
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataTable: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get Table data from the database (table PosMarkdownBarcodes)
    ''' </summary>
    ''' <param name="aspParams">Filter retrieved rows where field values LIKE (String) or = (Integer) the parameter values. Add parameters by field name (must have same name "@FieldName". ALL parameters are joined by "AND"</param>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtPosMarkdownBarcodes
        ' Same filter as GetDataTableLike, followed by the caller's ORDER BY text.
        Using objTrace As New TraceObject
            Try
                ' Create a list of filter strings for each parameter
                Dim aWhere As New List(Of String)

                Dim strSql As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"
                For Each sp In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    If TypeOf sp.Value Is String Then
                        aWhere.Add("[" & sp.ParameterName.Trim("@"c).Replace("]", "]]") & "] LIKE " & sp.ParameterName)
                    Else
                        aWhere.Add("[" & sp.ParameterName.Trim("@"c).Replace("]", "]]") & "] = " & sp.ParameterName)
                    End If
                Next
                If aWhere.Count > 0 Then strSql = strSql & " WHERE " & Join(aWhere.ToArray, " AND ")
                ' strOrderBy is appended to the SQL text unchanged, so it must already be a valid
                ' ORDER BY list of columns, optionally with ASC or DESC.
                strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cm As New SqlCommand(strSql, cn)
                        cm.CommandTimeout = 60
                        cm.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cm)
                            GetDataTableLikeSort = New clsDtPosMarkdownBarcodes
                            da.Fill(GetDataTableLikeSort)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataTable: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get a single record from the database (table PosMarkdownBarcodes)
    ''' </summary>
    ''' <param name="intID">Primary index (integer, auto increment)</param>
    Friend Shared Function GetDataTable(intID As Integer) As clsDtPosMarkdownBarcodes
        ' Returns the rows whose ID equals intID in a new typed table. The table is empty when
        ' none match.
        Using objTrace As New TraceObject
            Try
                Dim strSql As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes] WHERE [ID] = @ID"

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cm As New SqlCommand(strSql, cn)
                        cm.CommandTimeout = 60
                        ' The ID is sent as a parameter, so only rows whose ID equals intID are
                        ' returned.
                        cm.Parameters.AddWithValue("@ID", intID)
                        Using da As New SqlDataAdapter(cm)
                            GetDataTable = New clsDtPosMarkdownBarcodes
                            da.Fill(GetDataTable)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataTable: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Get a single record from the database (table PosMarkdownBarcodes)
    ''' </summary>
    ''' <param name="intID">Primary index (integer, auto increment)</param>
    Friend Shared Function GetDataTableSort(strOrderBy As String, intID As Integer) As clsDtPosMarkdownBarcodes
        Using objTrace As New TraceObject
            Try
                ' strOrderBy is appended unchanged after the ID filter and must be a valid ORDER
                ' BY list.
                Dim strSql As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes] WHERE [ID] = @ID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cm As New SqlCommand(strSql, cn)
                        cm.CommandTimeout = 60
                        cm.Parameters.AddWithValue("@ID", intID)
                        Using da As New SqlDataAdapter(cm)
                            GetDataTableSort = New clsDtPosMarkdownBarcodes
                            da.Fill(GetDataTableSort)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataTable: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get records from the database (table PosMarkdownBarcodes)
    ''' </summary>
    ''' <returns>Dataset of them all</returns>
    Friend Shared Function GetDataSet() As clsDsPosMarkdownBarcodes
        Using objTrace As New TraceObject
            Try
                ' GetDataSet() with no arguments resolves to this overload rather than the
                ' ParamArray one. Both send the same query and return every row.
                Dim strSql As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cm As New SqlCommand(strSql, cn)
                        cm.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cm)
                            GetDataSet = New clsDsPosMarkdownBarcodes
                            ' Naming the source table puts the rows into the typed data set's
                            ' PosMarkdownBarcodes table. Without it, Fill would create a separate
                            ' table named "Table".
                            da.Fill(GetDataSet, "PosMarkdownBarcodes")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataSet: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Get records from the database (table PosMarkdownBarcodes)
    ''' </summary>
    ''' <returns>Dataset of them all</returns>
    Friend Shared Function GetDataSetSort(strOrderBy As String) As clsDsPosMarkdownBarcodes
        Using objTrace As New TraceObject
            Try
                ' strOrderBy is appended unchanged and must be a valid ORDER BY list.
                Dim strSql As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cm As New SqlCommand(strSql, cn)
                        cm.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cm)
                            GetDataSetSort = New clsDsPosMarkdownBarcodes
                            da.Fill(GetDataSetSort, "PosMarkdownBarcodes")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataSet: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Get Table data from the database (table PosMarkdownBarcodes)
    ''' </summary>
    ''' <param name="aspParams">Filter retrieved rows where field values = (String OR Integer) the parameter values. Add parameters by field name (must have same name "@FieldName". ALL parameters are joined by "AND"</param>
    Friend Shared Function GetDataSet(ParamArray aspParams() As SqlParameter) As clsDsPosMarkdownBarcodes
        ' Builds a WHERE clause from the parameter names with "=" for every value. Returns the
        ' rows in a new typed data set.
        Using objTrace As New TraceObject
            Try
                ' Create a list of filter strings for each parameter
                Dim aWhere As New List(Of String)

                Dim strSql As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"
                For Each sp In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' Unlike the Like variants, String values are also compared with "=", so '%'
                    ' and '_' in a value are matched as literal characters.
                    aWhere.Add("[" & sp.ParameterName.Trim("@"c).Replace("]", "]]") & "] = " & sp.ParameterName)
                Next
                If aWhere.Count > 0 Then strSql = strSql & " WHERE " & Join(aWhere.ToArray, " AND ")

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cm As New SqlCommand(strSql, cn)
                        cm.CommandTimeout = 60
                        cm.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cm)
                            GetDataSet = New clsDsPosMarkdownBarcodes
                            da.Fill(GetDataSet, "PosMarkdownBarcodes")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataSet: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get Table data from the database (table PosMarkdownBarcodes)
    ''' </summary>
    ''' <param name="aspParams">Filter retrieved rows where field values = (String OR Integer) the parameter values. Add parameters by field name (must have same name "@FieldName". ALL parameters are joined by "AND"</param>
    Friend Shared Function GetDataSetSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsPosMarkdownBarcodes
        ' Same filter as the "=" GetDataSet overload, followed by the caller's ORDER BY text.
        Using objTrace As New TraceObject
            Try
                ' Create a list of filter strings for each parameter
                Dim aWhere As New List(Of String)

                Dim strSql As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"
                For Each sp In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' Every value, String or not, is compared with "=". There is no pattern
                    ' matching here.
                    aWhere.Add("[" & sp.ParameterName.Trim("@"c).Replace("]", "]]") & "] = " & sp.ParameterName)
                Next
                If aWhere.Count > 0 Then strSql = strSql & " WHERE " & Join(aWhere.ToArray, " AND ")
                strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cm As New SqlCommand(strSql, cn)
                        cm.CommandTimeout = 60
                        cm.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cm)
                            GetDataSetSort = New clsDsPosMarkdownBarcodes
                            da.Fill(GetDataSetSort, "PosMarkdownBarcodes")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataSet: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Get Table data from the database (table PosMarkdownBarcodes)
    ''' </summary>
    ''' <param name="aspParams">Filter retrieved rows where field values LIKE (String) or = (Integer) the parameter values. Add parameters by field name (must have same name "@FieldName". ALL parameters are joined by "AND"</param>
    Friend Shared Function GetDataSetLike(ParamArray aspParams() As SqlParameter) As clsDsPosMarkdownBarcodes
        ' Same LIKE/"=" filter as GetDataTableLike, but the rows are returned in a typed data set.
        Using objTrace As New TraceObject
            Try
                ' Create a list of filter strings for each parameter
                Dim aWhere As New List(Of String)

                Dim strSql As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"
                For Each sp In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    If TypeOf sp.Value Is String Then
                        aWhere.Add("[" & sp.ParameterName.Trim("@"c).Replace("]", "]]") & "] LIKE " & sp.ParameterName)
                    Else
                        aWhere.Add("[" & sp.ParameterName.Trim("@"c).Replace("]", "]]") & "] = " & sp.ParameterName)
                    End If
                Next
                If aWhere.Count > 0 Then strSql = strSql & " WHERE " & Join(aWhere.ToArray, " AND ")

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cm As New SqlCommand(strSql, cn)
                        cm.CommandTimeout = 60
                        cm.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cm)
                            GetDataSetLike = New clsDsPosMarkdownBarcodes
                            da.Fill(GetDataSetLike, "PosMarkdownBarcodes")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataSet: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get Table data from the database (table PosMarkdownBarcodes)
    ''' </summary>
    ''' <param name="aspParams">Filter retrieved rows where field values LIKE (String) or = (Integer) the parameter values. Add parameters by field name (must have same name "@FieldName". ALL parameters are joined by "AND"</param>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsPosMarkdownBarcodes
        ' LIKE/"=" filter followed by the caller's ORDER BY text, returned in a typed data set.
        Using objTrace As New TraceObject
            Try
                ' Create a list of filter strings for each parameter
                Dim aWhere As New List(Of String)

                Dim strSql As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"
                For Each sp In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    If TypeOf sp.Value Is String Then
                        aWhere.Add("[" & sp.ParameterName.Trim("@"c).Replace("]", "]]") & "] LIKE " & sp.ParameterName)
                    Else
                        aWhere.Add("[" & sp.ParameterName.Trim("@"c).Replace("]", "]]") & "] = " & sp.ParameterName)
                    End If
                Next
                If aWhere.Count > 0 Then strSql = strSql & " WHERE " & Join(aWhere.ToArray, " AND ")
                strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cm As New SqlCommand(strSql, cn)
                        cm.CommandTimeout = 60
                        cm.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cm)
                            GetDataSetLikeSort = New clsDsPosMarkdownBarcodes
                            da.Fill(GetDataSetLikeSort, "PosMarkdownBarcodes")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataSet: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Get a single record from the database (table PosMarkdownBarcodes)
    ''' </summary>
    ''' <param name="intID">Primary index (integer, auto increment)</param>
    Friend Shared Function GetDataSet(intID As Integer) As clsDsPosMarkdownBarcodes
        Using objTrace As New TraceObject
            Try
                Dim strSql As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes] WHERE [ID] = @ID"

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cm As New SqlCommand(strSql, cn)
                        cm.CommandTimeout = 60
                        cm.Parameters.AddWithValue("@ID", intID)
                        Using da As New SqlDataAdapter(cm)
                            GetDataSet = New clsDsPosMarkdownBarcodes
                            da.Fill(GetDataSet, "PosMarkdownBarcodes")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataSet: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Get a single record from the database (table PosMarkdownBarcodes)
    ''' </summary>
    ''' <param name="intID">Primary index (integer, auto increment)</param>
    Friend Shared Function GetDataSetSort(strOrderBy As String, intID As Integer) As clsDsPosMarkdownBarcodes
        ' Rows whose ID equals intID, sorted by the caller's ORDER BY text, returned in a typed
        ' data set.
        Using objTrace As New TraceObject
            Try
                Dim strSql As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes] WHERE [ID] = @ID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cm As New SqlCommand(strSql, cn)
                        cm.CommandTimeout = 60
                        cm.Parameters.AddWithValue("@ID", intID)
                        Using da As New SqlDataAdapter(cm)
                            GetDataSetSort = New clsDsPosMarkdownBarcodes
                            da.Fill(GetDataSetSort, "PosMarkdownBarcodes")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataSet: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get a single record from the database (table PosMarkdownBarcodes)
    ''' </summary>
    ''' <param name="intID">Primary index (integer, auto increment)</param>
    Friend Shared Function GetRecord(intID As Integer) As clsDsPosMarkdownBarcodes
        ' Sends the same query as GetDataSet(intID) and also returns a typed data set.
        Using objTrace As New TraceObject
            Try
                Dim strSql As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes] WHERE [ID] = @ID"

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cm As New SqlCommand(strSql, cn)
                        cm.CommandTimeout = 60
                        cm.Parameters.AddWithValue("@ID", intID)
                        Using da As New SqlDataAdapter(cm)
                            ' When no row has this ID, the returned data set holds an empty
                            ' PosMarkdownBarcodes table, not Nothing.
                            GetRecord = New clsDsPosMarkdownBarcodes
                            da.Fill(GetRecord, "PosMarkdownBarcodes")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetRecord: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function


End Class
