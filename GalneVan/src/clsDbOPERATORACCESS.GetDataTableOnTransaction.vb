#Region " Imports "

Imports System.Data.SqlClient

#End Region

Partial Public NotInheritable Class clsDbOPERATORACCESS

#Region " Get DataTable "

    Friend Overloads Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtOPERATORACCESS

        ' The Using disposes the trace object on every exit path, including both rethrows below.
        Using TraceObject As New modPerformance.TraceObject

            Try

                ' A temporary variable for storing the query string. Using a
                ' temporary variable frees up memory no longer referenced.
                Dim strQuery As String

                ' A sub parameters test collection
                Dim colParamWhere As New System.Collections.Generic.List(Of String)

                strQuery = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS]"

                ' Each parameter adds one clause, and the clauses are joined with AND, so a row
                ' must satisfy all of them.
                For Each spParam As SqlParameter In aspParams

                    ' The name serves as the SQL placeholder and, once trimmed, as the column
                    ' name. This throw is inside the Try, so the caller receives it wrapped in the
                    ' ApplicationException built below.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Trim removes '@' from both ends of the name. For example, @fldOperatorCode
                    ' gives "[fldOperatorCode] = @fldOperatorCode".
                    colParamWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)

                Next

                ' With no clauses the WHERE keyword is left out, because a bare WHERE would not
                ' parse.
                If colParamWhere.Count > 0 Then
                    strQuery &= " WHERE " & Join(colParamWhere.ToArray, " AND ")
                End If

                ' ORDER BY must come after any WHERE clause, so it is appended last.
                strQuery &= " ORDER BY " & CheckedOrderByClause(strOrderBy)

                ' Create a command to obtain the data with
                Using cmdSelect As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)

                    ' The timeout is in seconds. A query running longer than 5 seconds raises a
                    ' SqlException, which reaches the caller wrapped as an ApplicationException.
                    cmdSelect.CommandTimeout = 5

                    ' Add the parameters to the command
                    cmdSelect.Parameters.AddRange(aspParams)

                    ' Create a data adapter for loading the data into a data table
                    Using daTable As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
                        ' Create an instance of the data table
                        GetDataTableSort = New clsDtOPERATORACCESS
                        ' Fill the data table with the selected rows
                        daTable.Fill(GetDataTableSort)
                    End Using

                End Using

            Catch thrEx As Threading.ThreadAbortException
                ' This catch must stay ahead of the general one, or the thread abort would be
                ' wrapped like any other error.
                TraceObject.Exception(thrEx)
                ' The abort is rethrown unchanged so the caller still sees a ThreadAbortException.
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                ' The original exception is kept as InnerException, and its message is appended
                ' after the table name.
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataTable: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Like the equality filter, but a parameter whose Value is a String is compared with LIKE, so
    ''' callers can pass % and _ wildcards. Other values are compared with =. The rows are not
    ''' sorted.
    ''' </summary>
    Friend Overloads Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtOPERATORACCESS

        Using TraceObject As New modPerformance.TraceObject

            Try

                ' A temporary variable for storing the query string. Using a
                ' temporary variable frees up memory no longer referenced.
                Dim strQuery As String

                ' A sub parameters test collection
                Dim colParamWhere As New System.Collections.Generic.List(Of String)

                strQuery = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS]"

                For Each spParam As SqlParameter In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The test is on the runtime type of Value. A value of Nothing or DBNull is
                    ' not a String, so it takes the = branch.
                    If TypeOf (spParam.Value) Is String Then
                        ' For example, @fldAccessID holding the string "12%" gives "[fldAccessID]
                        ' LIKE @fldAccessID".
                        colParamWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        colParamWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If

                Next

                ' With no parameters no WHERE is added, and every row is returned.
                If colParamWhere.Count > 0 Then
                    strQuery &= " WHERE " & Join(colParamWhere.ToArray, " AND ")
                End If

                ' Create a command to obtain the data with
                Using cmdSelect As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)

                    ' As in the other queries, a 5 second timeout surfaces as a wrapped
                    ' SqlException.
                    cmdSelect.CommandTimeout = 5

                    ' Add the parameters to the command
                    cmdSelect.Parameters.AddRange(aspParams)

                    ' Create a data adapter for loading the data into a data table
                    Using daTable As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
                        ' Create an instance of the data table
                        GetDataTableLike = New clsDtOPERATORACCESS
                        ' Fill the data table with the selected rows
                        daTable.Fill(GetDataTableLike)
                    End Using

                End Using

            Catch thrEx As Threading.ThreadAbortException
                ' Logged and rethrown unwrapped, as in the sorted variant.
                TraceObject.Exception(thrEx)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                ' Wrapped with the original exception kept as InnerException.
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataTable: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' LIKE filtering for string values, = for all others, followed by a checked sort.
    ''' </summary>
    Friend Overloads Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtOPERATORACCESS

        Using TraceObject As New modPerformance.TraceObject

            Try

                ' A temporary variable for storing the query string. Using a
                ' temporary variable frees up memory no longer referenced.
                Dim strQuery As String

                ' A sub parameters test collection
                Dim colParamWhere As New System.Collections.Generic.List(Of String)

                strQuery = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS]"

                For Each spParam As SqlParameter In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The choice between LIKE and = is made per parameter, so one call can mix
                    ' wildcard and exact filters.
                    If TypeOf (spParam.Value) Is String Then
                        colParamWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        colParamWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If

                Next

                If colParamWhere.Count > 0 Then
                    strQuery &= " WHERE " & Join(colParamWhere.ToArray, " AND ")
                End If

                ' The sort text is checked only after the WHERE clause has been built, so it is
                ' appended in the right place.
                strQuery &= " ORDER BY " & CheckedOrderByClause(strOrderBy)

                ' Create a command to obtain the data with
                Using cmdSelect As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 5

                    ' Add the parameters to the command
                    cmdSelect.Parameters.AddRange(aspParams)

                    ' Create a data adapter for loading the data into a data table
                    Using daTable As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
                        ' Create an instance of the data table
                        GetDataTableLikeSort = New clsDtOPERATORACCESS
                        ' Fill the data table with the selected rows
                        daTable.Fill(GetDataTableLikeSort)
                    End Using

                End Using

            Catch thrEx As Threading.ThreadAbortException
                TraceObject.Exception(thrEx)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataTable: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Returns the rows whose operator code and access ID both equal the arguments. When nothing
    ''' matches, the table is empty rather than Nothing.
    ''' </summary>
    Friend Overloads Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal shtfldOperatorCode As Int16, ByVal lngfldAccessID As Int64) As clsDtOPERATORACCESS

        Using TraceObject As New modPerformance.TraceObject

            Try

                ' A temporary variable for storing the query string. Using a
                ' temporary variable frees up memory no longer referenced.
                Dim strQuery As String

                ' Both conditions are fixed, so the parameter names added below must match these
                ' placeholders exactly.
                strQuery = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                ' Create a command to obtain the data with
                Using cmdSelect As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)

                    ' A timeout of 5 seconds, as in the other queries.
                    cmdSelect.CommandTimeout = 5

                    ' Add the parameters
                    cmdSelect.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    ' AddWithValue infers SmallInt from Int16 and BigInt from Int64. Changing the
                    ' argument types changes the SQL types sent.
                    cmdSelect.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                    ' Create a data adapter for loading the data into a data table
                    Using daTable As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
                        ' Create an instance of the data table
                        GetDataTable = New clsDtOPERATORACCESS
                        ' Fill the data table with the selected rows
                        daTable.Fill(GetDataTable)
                    End Using

                End Using

            Catch thrEx As Threading.ThreadAbortException
                TraceObject.Exception(thrEx)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataTable: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' The same key lookup as GetDataTable, with the result ordered by a checked sort expression.
    ''' </summary>
    Friend Overloads Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal shtfldOperatorCode As Int16, ByVal lngfldAccessID As Int64) As clsDtOPERATORACCESS

        Using TraceObject As New modPerformance.TraceObject

            Try

                ' A temporary variable for storing the query string. Using a
                ' temporary variable frees up memory no longer referenced.
                Dim strQuery As String

                ' The sort text goes through CheckedOrderByClause before it is joined onto the
                ' fixed query.
                strQuery = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID" & " ORDER BY " & CheckedOrderByClause(strOrderBy)

                ' Create a command to obtain the data with
                Using cmdSelect As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 5

                    ' Add the parameters
                    cmdSelect.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    ' Types are inferred from Int16 and Int64, as in the unsorted lookup.
                    cmdSelect.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                    ' Create a data adapter for loading the data into a data table
                    Using daTable As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
                        ' Create an instance of the data table
                        GetDataTableSort = New clsDtOPERATORACCESS
                        ' Fill the data table with the selected rows
                        daTable.Fill(GetDataTableSort)
                    End Using

                End Using

            Catch thrEx As Threading.ThreadAbortException
                TraceObject.Exception(thrEx)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataTable: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

        End Using

    End Function

#End Region

#Region " Get DataSet "

    ''' <summary>
    ''' Returns every row, unsorted, in a clsDsOPERATORACCESS. Fill places the rows in the DataSet
    ''' table named OPERATORACCESS, and creates that table if the dataset has none by that name.
    ''' </summary>
    Friend Overloads Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsOPERATORACCESS

        Using TraceObject As New modPerformance.TraceObject

            Try

                ' A temporary variable for storing the query string. Using a
                ' temporary variable frees up memory no longer referenced.
                Dim strQuery As String

                ' Fill a string variable with the SQL statement necessary to obtain
                ' the required data to populate a record
                strQuery = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS]"

                ' Create a command to obtain the data with
                Using cmdSelect As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)

                    ' An unfiltered read of the whole table is still held to the 5 second limit.
                    cmdSelect.CommandTimeout = 5

                    ' Create a data adapter for loading the data into a data set
                    Using adpSelect As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
                        ' Create an instance of the data set
                        GetDataSet = New clsDsOPERATORACCESS
                        ' Fill the data set with the selected rows
                        adpSelect.Fill(GetDataSet, "OPERATORACCESS")
                    End Using

                End Using

            Catch thrEx As Threading.ThreadAbortException
                ' Logged and rethrown unwrapped.
                TraceObject.Exception(thrEx)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                ' The wrapping message names GetDataSet, and the original exception is kept as
                ' InnerException.
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataSet: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Every row, ordered by a checked sort, returned as a dataset.
    ''' </summary>
    Friend Overloads Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsOPERATORACCESS

        Using TraceObject As New modPerformance.TraceObject

            Try

                ' A temporary variable for storing the query string. Using a
                ' temporary variable frees up memory no longer referenced.
                Dim strQuery As String

                ' Fill a string variable with the SQL statement necessary to obtain
                ' the required data to populate a record
                strQuery = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS]" & " ORDER BY " & CheckedOrderByClause(strOrderBy)

                ' Create a command to obtain the data with
                Using cmdSelect As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)

                    ' A 5 second limit, as elsewhere.
                    cmdSelect.CommandTimeout = 5

                    ' Create a data adapter for loading the data into a data set
                    Using adpSelect As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
                        ' Create an instance of the data set
                        GetDataSetSort = New clsDsOPERATORACCESS
                        ' Fill the data set with the selected rows
                        adpSelect.Fill(GetDataSetSort, "OPERATORACCESS")
                    End Using

                End Using

            Catch thrEx As Threading.ThreadAbortException
                TraceObject.Exception(thrEx)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataSet: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Equality filters over the parameters, returned as a dataset. The parameter names are used as
    ''' column names, and each SqlParameter instance can be attached to only one command.
    ''' </summary>
    Friend Overloads Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsOPERATORACCESS

        Using TraceObject As New modPerformance.TraceObject

            Try

                ' A temporary variable for storing the query string. Using a
                ' temporary variable frees up memory no longer referenced.
                Dim strQuery As String

                ' A sub parameters test collection
                Dim colParamWhere As New System.Collections.Generic.List(Of String)

                strQuery = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS]"

                For Each spParam As SqlParameter In aspParams

                    ' This throw is inside the Try, so it reaches the caller wrapped in the
                    ' ApplicationException built below.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' For example, @fldAccessID gives "[fldAccessID] = @fldAccessID".
                    colParamWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)

                Next

                ' With no parameters every row is returned.
                If colParamWhere.Count > 0 Then
                    strQuery &= " WHERE " & Join(colParamWhere.ToArray, " AND ")
                End If

                ' Create a command to obtain the data with
                Using cmdSelect As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 5

                    ' Add the parameters to the command
                    cmdSelect.Parameters.AddRange(aspParams)

                    ' Create a data adapter for loading the data into a data set
                    Using adpSelect As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
                        ' Create an instance of the data set
                        GetDataSet = New clsDsOPERATORACCESS
                        ' Fill the data set with the selected rows
                        adpSelect.Fill(GetDataSet, "OPERATORACCESS")
                    End Using

                End Using

            Catch thrEx As Threading.ThreadAbortException
                TraceObject.Exception(thrEx)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataSet: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Equality filters followed by a checked sort, returned as a dataset.
    ''' </summary>
    Friend Overloads Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsOPERATORACCESS

        Using TraceObject As New modPerformance.TraceObject

            Try

                ' A temporary variable for storing the query string. Using a
                ' temporary variable frees up memory no longer referenced.
                Dim strQuery As String

                ' A sub parameters test collection
                Dim colParamWhere As New System.Collections.Generic.List(Of String)

                strQuery = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS]"

                For Each spParam As SqlParameter In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Each parameter name becomes the column it filters.
                    colParamWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)

                Next

                If colParamWhere.Count > 0 Then
                    strQuery &= " WHERE " & Join(colParamWhere.ToArray, " AND ")
                End If

                ' ORDER BY follows any WHERE clause.
                strQuery &= " ORDER BY " & CheckedOrderByClause(strOrderBy)

                ' Create a command to obtain the data with
                Using cmdSelect As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 5

                    ' Add the parameters to the command
                    cmdSelect.Parameters.AddRange(aspParams)

                    ' Create a data adapter for loading the data into a data set
                    Using adpSelect As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
                        ' Create an instance of the data set
                        GetDataSetSort = New clsDsOPERATORACCESS
                        ' Fill the data set with the selected rows
                        adpSelect.Fill(GetDataSetSort, "OPERATORACCESS")
                    End Using

                End Using

            Catch thrEx As Threading.ThreadAbortException
                TraceObject.Exception(thrEx)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataSet: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' String values are compared with LIKE so wildcards work, other values with =. The rows are
    ''' not sorted.
    ''' </summary>
    Friend Overloads Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsOPERATORACCESS

        Using TraceObject As New modPerformance.TraceObject

            Try

                ' A temporary variable for storing the query string. Using a
                ' temporary variable frees up memory no longer referenced.
                Dim strQuery As String

                ' A sub parameters test collection
                Dim colParamWhere As New System.Collections.Generic.List(Of String)

                strQuery = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS]"

                For Each spParam As SqlParameter In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Nothing and DBNull values are not Strings, so they take the = branch.
                    If TypeOf (spParam.Value) Is String Then
                        colParamWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        colParamWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If

                Next

                ' Clauses are joined with AND, and there is no WHERE when no parameters are given.
                If colParamWhere.Count > 0 Then
                    strQuery &= " WHERE " & Join(colParamWhere.ToArray, " AND ")
                End If

                ' Create a command to obtain the data with
                Using cmdSelect As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 5

                    ' Add the parameters to the command
                    cmdSelect.Parameters.AddRange(aspParams)

                    ' Create a data adapter for loading the data into a data set
                    Using adpSelect As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
                        ' Create an instance of the data set
                        GetDataSetLike = New clsDsOPERATORACCESS
                        ' Fill the data set with the selected rows
                        adpSelect.Fill(GetDataSetLike, "OPERATORACCESS")
                    End Using

                End Using

            Catch thrEx As Threading.ThreadAbortException
                TraceObject.Exception(thrEx)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataSet: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

        End Using

    End Function


    ''' <summary>
    ''' LIKE filtering for string values plus a checked sort, returned as a dataset.
    ''' </summary>
    Friend Overloads Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsOPERATORACCESS

        Using TraceObject As New modPerformance.TraceObject

            Try

                ' A temporary variable for storing the query string. Using a
                ' temporary variable frees up memory no longer referenced.
                Dim strQuery As String

                ' A sub parameters test collection
                Dim colParamWhere As New System.Collections.Generic.List(Of String)

                strQuery = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS]"

                For Each spParam As SqlParameter In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The operator is picked per parameter from the runtime type of its Value.
                    If TypeOf (spParam.Value) Is String Then
                        colParamWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        colParamWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If

                Next

                If colParamWhere.Count > 0 Then
                    strQuery &= " WHERE " & Join(colParamWhere.ToArray, " AND ")
                End If

                ' Appended after the WHERE clause.
                strQuery &= " ORDER BY " & CheckedOrderByClause(strOrderBy)

                ' Create a command to obtain the data with
                Using cmdSelect As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 5

                    ' Add the parameters to the command
                    cmdSelect.Parameters.AddRange(aspParams)

                    ' Create a data adapter for loading the data into a data set
                    Using adpSelect As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
                        ' Create an instance of the data set
                        GetDataSetLikeSort = New clsDsOPERATORACCESS
                        ' Fill the data set with the selected rows
                        adpSelect.Fill(GetDataSetLikeSort, "OPERATORACCESS")
                    End Using

                End Using

            Catch thrEx As Threading.ThreadAbortException
                TraceObject.Exception(thrEx)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataSet: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

        End Using

    End Function
    ''' <summary>
    ''' A key lookup returned as a dataset, with both columns compared by equality. When nothing
    ''' matches, the dataset table is empty.
    ''' </summary>
    Friend Overloads Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal shtfldOperatorCode As Int16, ByVal lngfldAccessID As Int64) As clsDsOPERATORACCESS

        Using TraceObject As New modPerformance.TraceObject

            Try

                ' A temporary variable for storing the query string. Using a
                ' temporary variable frees up memory no longer referenced.
                Dim strQuery As String

                ' Fill a string variable with the SQL statement necessary to obtain
                ' the required data to populate a record
                strQuery = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                ' Create a command to obtain the data with
                Using cmdSelect As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)


                    cmdSelect.CommandTimeout = 5
                    ' Add the parameters
                    cmdSelect.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    ' SmallInt and BigInt are inferred from the argument types.
                    cmdSelect.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                    ' Create a data adapter for loading the data into a data set
                    Using adpSelect As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
                        ' Create an instance of the data set
                        GetDataSet = New clsDsOPERATORACCESS
                        ' Fill the data set with the selected rows
                        adpSelect.Fill(GetDataSet, "OPERATORACCESS")
                    End Using

                End Using

            Catch thrEx As Threading.ThreadAbortException
                TraceObject.Exception(thrEx)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataSet: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

        End Using

    End Function

#End Region

#Region " Get Record "

    ''' <summary>
    ''' Runs the same key lookup as the key overload of GetDataSet. Only the method named in the
    ''' error message differs.
    ''' </summary>
    Friend Overloads Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal shtfldOperatorCode As Int16, ByVal lngfldAccessID As Int64) As clsDsOPERATORACCESS

        Using TraceObject As New modPerformance.TraceObject

            Try

                ' A temporary variable for storing the query string. Using a
                ' temporary variable frees up memory no longer referenced.
                Dim strQuery As String

                ' Fill a string variable with the SQL statement necessary to obtain
                ' the required data to populate a record
                strQuery = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                ' Create a command to obtain the data with
                Using cmdSelect As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)


                    cmdSelect.CommandTimeout = 5
                    ' Add the parameters
                    cmdSelect.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    ' The placeholder names must match the query text above.
                    cmdSelect.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                    ' Create a data adapter for loading the data into a data set
                    Using adpSelect As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
                        ' Create an instance of the data set
                        GetRecord = New clsDsOPERATORACCESS
                        ' Fill the data set with the selected rows
                        adpSelect.Fill(GetRecord, "OPERATORACCESS")
                    End Using

                End Using

            Catch thrEx As Threading.ThreadAbortException
                TraceObject.Exception(thrEx)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                ' The original exception is kept as InnerException.
                Throw New ApplicationException("clsDbOPERATORACCESS.GetRecord: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

        End Using

    End Function

#End Region

#Region " Helpers "

    ''' <summary>
    ''' Rebuilds a caller's sort text from known parts only. For example,
    ''' "operatoraccess.fldaccessid desc, [fldOperatorCode]" becomes "[fldAccessID] DESC,
    ''' [fldOperatorCode]". Any other input throws "Invalid sort expression.", which callers receive
    ''' wrapped by their own catch.
    ''' </summary>
    Private Shared Function CheckedOrderByClause(ByVal strOrderBy As String) As String

        ' A null or empty expression falls back to the key columns, so ORDER BY is never left bare.
        If String.IsNullOrEmpty(strOrderBy) Then
            Return "[fldOperatorCode], [fldAccessID]"
        End If

        ' Accept only a comma separated list of the table's columns, each
        ' optionally bracketed or table qualified and followed by ASC or DESC
        Dim astrColumns() As String = {"fldOperatorCode", "fldAccessID", "fldOperatorAccessGranted"}
        ' Holds the rebuilt terms in the caller's order, so the sort priority is kept.
        Dim colTerms As New System.Collections.Generic.List(Of String)

        ' Each comma-separated piece is one sort term. A trailing or doubled comma yields an empty
        ' term, which is rejected below.
        For Each strTerm As String In strOrderBy.Split(","c)

            ' Splits on spaces, tabs and line breaks, dropping empty pieces, so "fldAccessID
            ' DESC" and a tab-separated term both give two parts.
            Dim astrParts() As String = strTerm.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)

            ' A term must be a column alone or a column followed by one direction word. Zero parts
            ' means an empty term; three or more are rejected.
            If astrParts.Length < 1 OrElse astrParts.Length > 2 Then
                Throw New ApplicationException("Invalid sort expression.")
            End If

            ' Brackets are removed wherever they appear, so "[OPERATORACCESS].[fldAccessID]"
            ' becomes "OPERATORACCESS.fldAccessID".
            Dim strColumn As String = astrParts(0).Replace("[", "").Replace("]", "")

            ' The table prefix is matched ignoring case and removed. Other prefixes are left in
            ' place and then fail the column match.
            If strColumn.StartsWith("OPERATORACCESS.", StringComparison.OrdinalIgnoreCase) Then
                strColumn = strColumn.Substring("OPERATORACCESS.".Length)
            End If

            ' The match ignores case. The emitted name is taken from the list, so only the list's
            ' own spelling reaches the query.
            Dim strMatch As String = Array.Find(astrColumns, Function(s As String) String.Equals(s, strColumn, StringComparison.OrdinalIgnoreCase))

            If strMatch Is Nothing Then
                Throw New ApplicationException("Invalid sort expression.")
            End If

            ' The column is re-bracketed in its listed spelling.
            Dim strOut As String = "[" & strMatch & "]"

            ' With no direction word, SQL Server's default ascending order applies.
            If astrParts.Length = 2 Then
                If String.Equals(astrParts(1), "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(astrParts(1), "DESC", StringComparison.OrdinalIgnoreCase) Then
                    ' The direction is uppercased, so only "ASC" or "DESC" is emitted.
                    strOut &= " " & astrParts(1).ToUpperInvariant()
                Else
                    Throw New ApplicationException("Invalid sort expression.")
                End If
            End If

            colTerms.Add(strOut)

        Next

        ' The terms are rejoined with ", ", so the result contains only bracketed known columns
        ' and direction words.
        Return String.Join(", ", colTerms.ToArray())

    End Function

#End Region

End Class
