' Reads rows of the ProductAdditional table over a SqlConnection supplied by the caller. It
' returns them either as a typed clsDtProductAdditional table or as a clsDsProductAdditional data
' set filled under the table name ProductAdditional. Each method builds one SELECT of the same
' eleven columns and may narrow it by a GUID key, or by SqlParameter objects whose names also
' serve as column names. A method may also append an ORDER BY, which must first pass
' CheckedOrderBy. Every method works inside a TraceObject and a Try block, so failures are
' reported to that object and rethrown as ApplicationException, except thread aborts, which pass
' through unchanged.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports GalneVan.modPerformance

Partial Public NotInheritable Class clsDbProductAdditional

#Region " Methods "

#Region " Get Data Table "

    'Returns Data Table
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtProductAdditional

        ' Combines both filter styles with sorting: parameters holding String values become LIKE
        ' tests, all others become equality tests, and the rows are ordered by the checked
        ' strOrderBy. The TraceObject is disposed when the Using block ends, whether the query
        ' succeeded or threw.
        Using TraceObject = New modPerformance.TraceObject

            Try

                'Local Variables
                Dim strSQL As String
                Dim aspParam As SqlParameter
                ' lstWhere collects one predicate per parameter, in the order the caller passed
                ' the parameters, so the WHERE clause follows that order.
                Dim lstWhere As New System.Collections.Generic.List(Of String)

                'Build SQL
                strSQL = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

                'Build Where
                For Each aspParam In aspParams
                    ' Parameter names must carry the '@' prefix because the same name is written
                    ' both as the placeholder and, with '@' removed, as the column. This exception
                    ' is raised inside the Try, so the caller receives it wrapped by the generic
                    ' handler below.
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ElseIf TypeOf aspParam.Value Is String Then
                        ' A String value selects LIKE, so any wildcards must be in the value
                        ' itself. A parameter @ProductCode with value "AB%" yields [ProductCode]
                        ' LIKE @ProductCode and matches codes beginning with AB; without % or _ it
                        ' matches only the exact text. Trim strips '@' from both ends of the name,
                        ' so "@Code@" would also give [Code].
                        lstWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        ' Any value that is not a String, including DBNull, falls back to an
                        ' equality test; a Guid in @VehicleID gives [VehicleID] = @VehicleID.
                        lstWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                ' With no parameters the list stays empty and no WHERE is added, so every row of
                ' the table is returned.
                If lstWhere.Count > 0 Then
                    ' Predicates are joined with AND, so each added parameter narrows the result;
                    ' two parameters give WHERE [A] LIKE @A AND [B] = @B.
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                'Order by
                strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)

                'SQL Command
                Using scmData As SqlCommand = New SqlCommand(strSQL, scConnection)
                    ' CommandTimeout is measured in seconds, so a query running longer than a
                    ' minute fails and is reported through the catch blocks below.
                    scmData.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are attached here. Their names match
                    ' the placeholders in the WHERE text because that text was built from the same
                    ' names.
                    scmData.Parameters.AddRange(aspParams)

                    'Fill data adapter
                    Using adapData = New SqlDataAdapter(scmData)

                        'Table Instance
                        GetDataTableLikeSort = New clsDtProductAdditional
                        ' Fill opens the connection if it is closed and closes it again
                        ' afterwards; a connection passed in already open is left open. A query
                        ' with no matching rows still returns an empty table, not Nothing.
                        adapData.Fill(GetDataTableLikeSort)
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                ' A thread abort is recorded and rethrown as it is, so the next handler does not
                ' turn it into an ApplicationException.
                TraceObject.Exception(exThread)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                ' Every other failure, including the '@' check and an invalid sort expression, is
                ' wrapped with the table name and the original message, and the original exception
                ' becomes InnerException.
                Throw New System.ApplicationException("clsDbProductAdditional.GetDataTable: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    'Returns Data Table
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal guidProductAdditionalID As System.Guid) As clsDtProductAdditional

        ' Looks up the rows for one ProductAdditional key into a typed table, and an unknown key
        ' gives an empty table. The SQL text is fixed, so only the parameter value varies between
        ' calls.
        Using TraceObject = New modPerformance.TraceObject

            Try

                'Build SQL
                Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional] WHERE [ProductAdditionalID] = @ProductAdditionalID"

                'SQL Command
                Using scmData As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmData.CommandTimeout = 60
                    ' AddWithValue infers the parameter type from the Guid argument, so the
                    ' comparison with [ProductAdditionalID] is made as a uniqueidentifier.
                    scmData.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)

                    'Fill data adapter
                    Using adapData = New SqlDataAdapter(scmData)
                        'Table Instance
                        GetDataTable = New clsDtProductAdditional
                        adapData.Fill(GetDataTable)
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                TraceObject.Exception(exThread)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbProductAdditional.GetDataTable: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    'Returns Data Table
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidProductAdditionalID As System.Guid) As clsDtProductAdditional

        ' Runs the same key lookup as GetDataTable with an ORDER BY appended. CheckedOrderBy runs
        ' while the SQL string is built, so a bad sort expression fails before any command is
        ' created.
        Using TraceObject = New modPerformance.TraceObject

            Try

                'Build SQL
                Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional] WHERE [ProductAdditionalID] = @ProductAdditionalID ORDER BY " & CheckedOrderBy(strOrderBy)

                'SQL Command
                Using scmData As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmData.CommandTimeout = 60
                    scmData.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)

                    'Fill data adapter
                    Using adapData = New SqlDataAdapter(scmData)
                        'Table Instance
                        GetDataTableSort = New clsDtProductAdditional
                        adapData.Fill(GetDataTableSort)
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                TraceObject.Exception(exThread)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbProductAdditional.GetDataTable: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

        End Using

    End Function

#End Region

#Region " Get Data Set "

    'Returns Data Set
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsProductAdditional

        ' Returns the whole table, unfiltered and unsorted, so the row order is whatever the
        ' server produces.
        Using TraceObject = New modPerformance.TraceObject

            Try

                'Build SQL
                Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

                'SQL Command
                Using scmData As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmData.CommandTimeout = 60

                    'Fill data adapter
                    Using adapData = New SqlDataAdapter(scmData)
                        'Table Instance
                        GetDataSet = New clsDsProductAdditional
                        ' The second argument names the DataTable inside the data set that
                        ' receives the rows; Fill creates a table with that name if the data set
                        ' does not already hold one.
                        adapData.Fill(GetDataSet, "ProductAdditional")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                TraceObject.Exception(exThread)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbProductAdditional.GetDataSet: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    'Returns Data Set
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsProductAdditional

        ' Returns the whole table ordered by the checked expression; for example, strOrderBy
        ' "ProductLogDateTime DESC" puts the latest log time first.
        Using TraceObject = New modPerformance.TraceObject

            Try

                'Build SQL
                Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional] ORDER BY " & CheckedOrderBy(strOrderBy)

                'SQL Command
                Using scmData As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmData.CommandTimeout = 60

                    'Fill data adapter
                    Using adapData = New SqlDataAdapter(scmData)
                        'Table Instance
                        GetDataSetSort = New clsDsProductAdditional
                        adapData.Fill(GetDataSetSort, "ProductAdditional")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                TraceObject.Exception(exThread)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbProductAdditional.GetDataSet: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    'Returns Data Set
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductAdditional

        ' Unlike the Like variants, this method turns every parameter into an equality test, even
        ' for String values, so "AB%" matches only the literal text AB%.
        Using TraceObject = New modPerformance.TraceObject

            Try

                'Local Variables
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lstWhere As New System.Collections.Generic.List(Of String)

                'Build SQL
                strSQL = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

                'Build Where
                For Each aspParam In aspParams
                    ' Applies the same '@' rule as the other filtered methods, and this exception
                    ' is likewise wrapped by the generic handler.
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    Else
                        lstWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                ' With an empty ParamArray no WHERE is added and every row is returned.
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                'SQL Command
                Using scmData As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmData.CommandTimeout = 60
                    scmData.Parameters.AddRange(aspParams)

                    'Fill data adapter
                    Using adapData = New SqlDataAdapter(scmData)
                        'Table Instance
                        GetDataSet = New clsDsProductAdditional
                        ' Rows go into the data set's ProductAdditional table, the same name every
                        ' data-set method here fills.
                        adapData.Fill(GetDataSet, "ProductAdditional")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                TraceObject.Exception(exThread)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbProductAdditional.GetDataSet: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    'Returns Data Set
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductAdditional

        ' Adds equality filters from the parameters, then the checked ORDER BY after the WHERE
        ' clause, because SQL requires ORDER BY to come last.
        Using TraceObject = New modPerformance.TraceObject

            Try

                'Local Variables
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lstWhere As New System.Collections.Generic.List(Of String)

                'Build SQL
                strSQL = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

                'Build Where
                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    Else
                        lstWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                'Order by
                strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)

                'SQL Command
                Using scmData As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmData.CommandTimeout = 60
                    scmData.Parameters.AddRange(aspParams)

                    'Fill data adapter
                    Using adapData = New SqlDataAdapter(scmData)
                        'Table Instance
                        GetDataSetSort = New clsDsProductAdditional
                        ' Rows arrive already in the requested order, since the sort is done by
                        ' the server.
                        adapData.Fill(GetDataSetSort, "ProductAdditional")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                TraceObject.Exception(exThread)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbProductAdditional.GetDataSet: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    'Returns Data Set
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductAdditional

        ' Applies the same predicate rules as GetDataTableLikeSort, LIKE for String values and
        ' equality otherwise, without sorting, and fills a data set.
        Using TraceObject = New modPerformance.TraceObject

            Try

                'Local Variables
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lstWhere As New System.Collections.Generic.List(Of String)

                'Build SQL
                strSQL = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

                'Build Where
                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ElseIf TypeOf aspParam.Value Is String Then
                        ' For example, @ProductAdditionalLabelName1 with "%Fresh%" finds that text
                        ' anywhere in the column.
                        lstWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lstWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                'SQL Command
                Using scmData As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmData.CommandTimeout = 60
                    scmData.Parameters.AddRange(aspParams)

                    'Fill data adapter
                    Using adapData = New SqlDataAdapter(scmData)
                        'Table Instance
                        GetDataSetLike = New clsDsProductAdditional
                        adapData.Fill(GetDataSetLike, "ProductAdditional")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                TraceObject.Exception(exThread)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbProductAdditional.GetDataSet: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    'Returns Data Set
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductAdditional

        ' Works like GetDataTableLikeSort: LIKE for String values, equality otherwise, then the
        ' checked ORDER BY, with the rows placed in a data set.
        Using TraceObject = New modPerformance.TraceObject

            Try

                'Local Variables
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lstWhere As New System.Collections.Generic.List(Of String)

                'Build SQL
                strSQL = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

                'Build Where
                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ElseIf TypeOf aspParam.Value Is String Then
                        lstWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lstWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                'Order by
                strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)

                'SQL Command
                Using scmData As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmData.CommandTimeout = 60
                    scmData.Parameters.AddRange(aspParams)

                    'Fill data adapter
                    Using adapData = New SqlDataAdapter(scmData)
                        'Table Instance
                        GetDataSetLikeSort = New clsDsProductAdditional
                        adapData.Fill(GetDataSetLikeSort, "ProductAdditional")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                TraceObject.Exception(exThread)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbProductAdditional.GetDataSet: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    'Returns Data Set
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal guidProductAdditionalID As System.Guid) As clsDsProductAdditional

        ' Runs the key lookup and returns a data set. It shares its SQL with GetDataTable and
        ' GetRecord and differs only in the container it fills.
        Using TraceObject = New modPerformance.TraceObject

            Try

                'Build SQL
                Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional] WHERE [ProductAdditionalID] = @ProductAdditionalID"

                'SQL Command
                Using scmData As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmData.CommandTimeout = 60
                    scmData.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)

                    'Fill data adapter
                    Using adapData = New SqlDataAdapter(scmData)
                        'Table Instance
                        GetDataSet = New clsDsProductAdditional
                        adapData.Fill(GetDataSet, "ProductAdditional")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                TraceObject.Exception(exThread)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbProductAdditional.GetDataSet: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    'Returns Data Set
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidProductAdditionalID As System.Guid) As clsDsProductAdditional

        ' Runs the key lookup with the checked ORDER BY appended, and fills a data set.
        Using TraceObject = New modPerformance.TraceObject

            Try

                'Build SQL
                Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional] WHERE [ProductAdditionalID] = @ProductAdditionalID ORDER BY " & CheckedOrderBy(strOrderBy)

                'SQL Command
                Using scmData As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmData.CommandTimeout = 60
                    scmData.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)

                    'Fill data adapter
                    Using adapData = New SqlDataAdapter(scmData)
                        'Table Instance
                        GetDataSetSort = New clsDsProductAdditional
                        adapData.Fill(GetDataSetSort, "ProductAdditional")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                TraceObject.Exception(exThread)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbProductAdditional.GetDataSet: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    'Returns Record
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal guidProductAdditionalID As System.Guid) As clsDsProductAdditional

        ' Returns a data set, not a single row, from the same key query as GetDataSet. Callers
        ' reach the row through the ProductAdditional table, which holds no rows when the key is
        ' unknown.
        Using TraceObject = New modPerformance.TraceObject

            Try

                'Build SQL
                Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional] WHERE [ProductAdditionalID] = @ProductAdditionalID"

                'SQL Command
                Using scmData As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmData.CommandTimeout = 60
                    scmData.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)

                    'Fill data adapter
                    Using adapData = New SqlDataAdapter(scmData)
                        'Table Instance
                        GetRecord = New clsDsProductAdditional
                        adapData.Fill(GetRecord, "ProductAdditional")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                TraceObject.Exception(exThread)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbProductAdditional.GetRecord: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    'Returns Record
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductAdditional

        ' Uses an equality-only filter like the ParamArray GetDataSet. With no parameters it
        ' returns every row, so a caller expecting one record must pass a filter that identifies
        ' one.
        Using TraceObject = New modPerformance.TraceObject

            Try

                'Local Variables
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lstWhere As New System.Collections.Generic.List(Of String)

                'Build SQL
                strSQL = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

                'Build Where
                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    Else
                        lstWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                'SQL Command
                Using scmData As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scmData.CommandTimeout = 60
                    scmData.Parameters.AddRange(aspParams)

                    'Fill data adapter
                    Using adapData = New SqlDataAdapter(scmData)
                        'Table Instance
                        GetRecord = New clsDsProductAdditional
                        ' The data set may hold zero, one or several rows, depending on how many
                        ' rows satisfy the combined equality tests.
                        adapData.Fill(GetRecord, "ProductAdditional")
                    End Using
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                TraceObject.Exception(exThread)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbProductAdditional.GetRecord: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try

        End Using

    End Function

#End Region

#Region " Helpers "

    'Accepts only column names, optionally bracketed or qualified, each with an optional ASC / DESC
    Private Shared Function CheckedOrderBy(ByVal strOrderBy As String) As String
        ' strTerm matches one sort key. The key is either a bracketed name with no brackets inside
        ' or a plain identifier starting with a letter or underscore, optionally followed by more
        ' dot-separated parts of either form, then optional whitespace and ASC or DESC.
        ' dbo.[ProductAdditional].ProductCode matches, as does VehicleID desc.
        Dim strTerm As String = "(?:\[[^\[\]]+\]|[A-Za-z_][A-Za-z0-9_]*)(?:\.(?:\[[^\[\]]+\]|[A-Za-z_][A-Za-z0-9_]*))*(?:\s+(?:ASC|DESC))?"
        ' The pattern is anchored at both ends and requires at least one term, with further terms
        ' separated by commas. "ProductCode DESC, [VehicleID]" passes, while an empty string, a
        ' trailing comma, a semicolon or a call such as NEWID() fails. IgnoreCase lets asc and
        ' desc pass in any case, and Nothing is rejected before IsMatch is called.
        If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*" & strTerm & "\s*(?:,\s*" & strTerm & "\s*)*$", RegexOptions.IgnoreCase) Then
            ' Callers receive this ArgumentException wrapped in an ApplicationException, because
            ' each one calls this function inside its Try block.
            Throw New System.ArgumentException("Invalid sort expression: " & strOrderBy)
        End If
        ' Once the input has passed the check it is returned unchanged, surrounding whitespace
        ' included.
        Return strOrderBy
    End Function

#End Region

#End Region

End Class
