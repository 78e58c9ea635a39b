' Reads rows of the DiscountType table over a connection supplied by the caller. It returns them
' either as a clsDtDiscountType table or as a clsDsDiscountType data set. Every method builds a
' SELECT of the same five columns and may add a WHERE clause, from a key or from SqlParameters
' whose names double as column names. In the Like variants, string values are compared with LIKE
' instead of =. Sort variants also append the caller's ORDER BY text, and the query then runs
' through a SqlDataAdapter. Each call creates and disposes its own command, adapter and trace
' object, while the connection stays with the caller; failures pass through the trace object and
' reach the caller wrapped in an ApplicationException, except ThreadAbortException, which is
' rethrown unwrapped.
Imports System.Data.SqlClient
Imports Valtatia

Partial Public NotInheritable Class clsDbDiscountType

#Region " Shared methods for accessing data "

#Region " Get DataTable "

    ''' <summary>
    ''' Gets all records from Discount Type and returns them as a clsDtDiscountType DataTable.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtDiscountType
        ' The trace object is created before the Try and disposed only after a Catch has rethrown,
        ' so it is still alive when an exception is handed to it.
        Using otiTrace As New TraceObject()
        Try
            ' These five columns are repeated in every method of this class, so adding or renaming
            ' a column means changing each query; the adapter matches result columns to the
            ' table's columns by name.
            Dim strSql As String = "SELECT " & _
            "[fldDiscountTypeID], " & _
            "[fldDiscountTypeDescription], " & _
            "[fldDiscountTypeActive], " & _
            "[fldDiscountTypePercentage], " & _
            "[DiscountTypeManagerOnly] " & _
            "FROM [DiscountType]"

            ' The connection belongs to the caller: disposing the command and adapter here does
            ' not close or dispose it.
            Using cmd As New SqlCommand(strSql, scConnection)
                ' CommandTimeout is in seconds; a query still running after 60 seconds fails with
                ' a SqlException, which the general handler below wraps.
                cmd.CommandTimeout = 60

                Using daAdapter As New SqlDataAdapter(cmd)

                    Dim dtReturn As New clsDtDiscountType()
                    ' Fill opens the connection if it is closed and closes it again afterwards,
                    ' but leaves an already open connection open; with no rows in DiscountType the
                    ' table comes back empty, not Nothing.
                    daAdapter.Fill(dtReturn)

                    ' Returning inside the Using blocks still disposes the adapter and command;
                    ' the filled table itself is not disposed and passes to the caller.
                    Return dtReturn
                End Using
            End Using
        Catch expException As Threading.ThreadAbortException
            ' This Catch must stay ahead of the general one, because clauses are tested in order
            ' and the Exception clause would otherwise wrap a thread abort in an
            ' ApplicationException.
            otiTrace.Exception(expException)
            ' A bare Throw rethrows the same exception object with its original stack trace.
            Throw

        Catch expException As Exception
            ' Every other failure, including SqlException from the server, connection errors and
            ' timeouts, is handed to the trace object before being wrapped.
            otiTrace.Exception(expException)
            ' The original exception stays as InnerException and its message is appended, so the
            ' SQL Server error details remain reachable by the caller.
            Throw New ApplicationException("clsDbDiscountType.GetDataTable: Error retrieving data from table ""DiscountType"": " & expException.Message, expException)

        End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets all records from Discount Type and returns them as a clsDtDiscountType DataTable.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtDiscountType
        Using otiTrace As New TraceObject()
        Try
            ' strOrderBy becomes part of the SQL text as given, so it must name columns of
            ' DiscountType.
            Dim strSql As String = "SELECT " & _
            "[fldDiscountTypeID], " & _
            "[fldDiscountTypeDescription], " & _
            "[fldDiscountTypeActive], " & _
            "[fldDiscountTypePercentage], " & _
            "[DiscountTypeManagerOnly] " & _
            "FROM [DiscountType] " & _
            "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            ' With strOrderBy Nothing or empty, the text ends in ORDER BY (SELECT NULL), which SQL
            ' Server accepts while leaving row order unspecified; with
            ' "[fldDiscountTypePercentage] DESC" it ends in FROM [DiscountType] ORDER BY
            ' [fldDiscountTypePercentage] DESC.
            Using cmd As New SqlCommand(strSql, scConnection)
                cmd.CommandTimeout = 60

                Using daAdapter As New SqlDataAdapter(cmd)

                    Dim dtReturn As New clsDtDiscountType()
                    ' The adapter adds rows in the order the server returns them, so the table's
                    ' row order follows the ORDER BY.
                    daAdapter.Fill(dtReturn)

                    Return dtReturn
                End Using
            End Using
        Catch expException As Threading.ThreadAbortException
            otiTrace.Exception(expException)
            Throw

        Catch expException As Exception
            otiTrace.Exception(expException)
            ' This message carries the GetDataTable prefix shared by every DataTable method here,
            ' so the inner exception's stack trace is what identifies which overload failed.
            Throw New ApplicationException("clsDbDiscountType.GetDataTable: Error retrieving data from table ""DiscountType"": " & expException.Message, expException)

        End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets values from Discount Type using a WHERE clause built from the provided
    ''' parameters, returning the results in a clsDtDiscountType DataTable.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, _
                                        ByVal ParamArray aspParams() As SqlParameter) As clsDtDiscountType
        Using otiTrace As New TraceObject()
        Try
            Dim strSql As String
            Dim spSqlParameter As SqlParameter
            ' Holds one condition per parameter; the conditions are joined with AND, so a row is
            ' returned only if it satisfies every supplied parameter.
            Dim alsParameters As List(Of String) = New List(Of String)()
            strSql = "SELECT " & _
            "[fldDiscountTypeID], " & _
            "[fldDiscountTypeDescription], " & _
            "[fldDiscountTypeActive], " & _
            "[fldDiscountTypePercentage], " & _
            "[DiscountTypeManagerOnly] " & _
            "FROM [DiscountType]"
            ' With no parameters passed, the ParamArray is an empty array and the loop adds
            ' nothing; passing Nothing instead makes the loop fail, and that failure reaches the
            ' caller wrapped by the general handler.
            For Each spSqlParameter In aspParams
                ' The column name is taken from the parameter name, so each parameter must be
                ' named @ followed by a DiscountType column name, e.g. @fldDiscountTypeActive.
                If Not spSqlParameter.ParameterName.StartsWith("@") Then
                    ' This exception is raised inside the Try, so the general handler traces it
                    ' and wraps it in a second ApplicationException whose message contains this
                    ' text.
                    Throw New ApplicationException(("Parameter name missing leading '@'. Parameter: " _
                                                    & spSqlParameter.ParameterName))
                Else
                    ' Trim removes @ from both ends of the name; @fldDiscountTypeActive yields
                    ' [fldDiscountTypeActive] = @fldDiscountTypeActive, so the value travels only
                    ' as a parameter and is never written into the SQL text.
                    alsParameters.Add(("[" & (spSqlParameter.ParameterName.Trim("@"c) & ("] = " & spSqlParameter.ParameterName))))
                End If
            Next
            ' Skipping the WHERE when the list is empty avoids a bare WHERE keyword, and the query
            ' then returns every row.
            If (alsParameters.Count > 0) Then
                ' Join is the Visual Basic Strings.Join; parameters @fldDiscountTypeActive and
                ' @fldDiscountTypePercentage give WHERE [fldDiscountTypeActive] =
                ' @fldDiscountTypeActive AND [fldDiscountTypePercentage] =
                ' @fldDiscountTypePercentage.
                strSql = (strSql & (" WHERE " & Join(alsParameters.ToArray(), " AND ")))
            End If
            Using cmd As New SqlCommand(strSql, scConnection)
                cmd.CommandTimeout = 60
                ' A SqlParameter can belong to only one parameter collection, so an object already
                ' added to another command is rejected here with an ArgumentException that the
                ' general handler wraps.
                cmd.Parameters.AddRange(aspParams)
                Using daAdapter As New SqlDataAdapter(cmd)
                    Dim dtReturn As New clsDtDiscountType()
                    daAdapter.Fill(dtReturn)
                    Return dtReturn
                End Using
            End Using
        Catch expException As Threading.ThreadAbortException
            otiTrace.Exception(expException)
            Throw
        Catch expException As Exception
            otiTrace.Exception(expException)
            Throw New ApplicationException("clsDbDiscountType.GetDataTable: Error retrieving data from table ""DiscountType"": " & expException.Message, expException)
        End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets values from Discount Type using a WHERE clause built from the provided
    ''' parameters, returning the results in a clsDtDiscountType DataTable.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
                                            ByVal scConnection As SqlConnection, _
                                            ByVal ParamArray aspParams() As SqlParameter) As clsDtDiscountType
        Using otiTrace As New TraceObject()
        Try
            Dim strSql As String
            Dim spSqlParameter As SqlParameter
            Dim alsParameters As List(Of String) = New List(Of String)()
            strSql = "SELECT " & _
            "[fldDiscountTypeID], " & _
            "[fldDiscountTypeDescription], " & _
            "[fldDiscountTypeActive], " & _
            "[fldDiscountTypePercentage], " & _
            "[DiscountTypeManagerOnly] " & _
            "FROM [DiscountType]"
            ' Each parameter is checked and turned into a condition exactly as in the unsorted
            ' parameter overload, so the same naming rule applies.
            For Each spSqlParameter In aspParams
                If Not spSqlParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException(("Parameter name missing leading '@'. Parameter: " _
                                                    & spSqlParameter.ParameterName))
                Else
                    alsParameters.Add(("[" & (spSqlParameter.ParameterName.Trim("@"c) & ("] = " & spSqlParameter.ParameterName))))
                End If
            Next
            If (alsParameters.Count > 0) Then
                ' With @fldDiscountTypeActive and strOrderBy "[fldDiscountTypeDescription]", the
                ' finished text ends in WHERE [fldDiscountTypeActive] = @fldDiscountTypeActive
                ' ORDER BY [fldDiscountTypeDescription].
                strSql = (strSql & (" WHERE " & Join(alsParameters.ToArray(), " AND ")))
            End If
            ' strOrderBy is appended as raw SQL text after the WHERE clause, so it must be a valid
            ' ORDER BY list such as "[fldDiscountTypeDescription] DESC".
            strSql = (strSql & (" ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)))
            Using cmd As New SqlCommand(strSql, scConnection)
                cmd.CommandTimeout = 60
                ' Parameters are attached only after the text is final; their names are exactly
                ' the placeholders written into the WHERE clause above.
                cmd.Parameters.AddRange(aspParams)
                Using daAdapter As New SqlDataAdapter(cmd)
                    Dim dtReturn As New clsDtDiscountType()
                    daAdapter.Fill(dtReturn)
                    Return dtReturn
                End Using
            End Using
        Catch expException As Threading.ThreadAbortException
            otiTrace.Exception(expException)
            Throw
        Catch expException As Exception
            otiTrace.Exception(expException)
            Throw New ApplicationException("clsDbDiscountType.GetDataTable: Error retrieving data from table ""DiscountType"": " & expException.Message, expException)
        End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets values from Discount Type using a WHERE clause built from the provided
    ''' parameters, returning the results in a clsDtDiscountType DataTable.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, _
                                            ByVal ParamArray aspParams() As SqlParameter) As clsDtDiscountType
        Using otiTrace As New TraceObject()
        Try
            Dim strSql As String
            Dim spSqlParameter As SqlParameter
            Dim alsParameters As List(Of String) = New List(Of String)()
            strSql = "SELECT " & _
            "[fldDiscountTypeID], " & _
            "[fldDiscountTypeDescription], " & _
            "[fldDiscountTypeActive], " & _
            "[fldDiscountTypePercentage], " & _
            "[DiscountTypeManagerOnly] " & _
            "FROM [DiscountType]"
            For Each spSqlParameter In aspParams
                If Not spSqlParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException(("Parameter name missing leading '@'. Parameter: " _
                                                    & spSqlParameter.ParameterName))
                Else
                    ' Only a parameter whose Value is a String gets LIKE, so % and _ in the value
                    ' act as wildcards; a Value of Nothing or DBNull.Value is not a String and
                    ' falls to the = branch.
                    If (TypeOf (spSqlParameter.Value) Is String) Then
                        ' E.g. @fldDiscountTypeDescription set to "Staff%" gives
                        ' [fldDiscountTypeDescription] LIKE @fldDiscountTypeDescription and
                        ' matches descriptions beginning with Staff; a value without wildcards
                        ' matches the whole text only.
                        alsParameters.Add(("[" & (spSqlParameter.ParameterName.Trim("@"c) & ("] LIKE " & spSqlParameter.ParameterName))))
                    Else
                        ' Numeric and other non-string values are compared with =; a DBNull.Value
                        ' compared with = matches no row under SQL Server's default null handling.
                        alsParameters.Add(("[" & (spSqlParameter.ParameterName.Trim("@"c) & ("] = " & spSqlParameter.ParameterName))))
                    End If
                End If
            Next
            If (alsParameters.Count > 0) Then
                ' Mixed conditions are still joined with AND, e.g. [fldDiscountTypeDescription]
                ' LIKE @fldDiscountTypeDescription AND [fldDiscountTypeActive] =
                ' @fldDiscountTypeActive.
                strSql = (strSql & (" WHERE " & Join(alsParameters.ToArray(), " AND ")))
            End If
            Using cmd As New SqlCommand(strSql, scConnection)
                cmd.CommandTimeout = 60
                cmd.Parameters.AddRange(aspParams)
                Using daAdapter As New SqlDataAdapter(cmd)
                    Dim dtReturn As New clsDtDiscountType()
                    daAdapter.Fill(dtReturn)
                    Return dtReturn
                End Using
            End Using
        Catch expException As Threading.ThreadAbortException
            otiTrace.Exception(expException)
            Throw
        Catch expException As Exception
            otiTrace.Exception(expException)
            Throw New ApplicationException("clsDbDiscountType.GetDataTable: Error retrieving data from table ""DiscountType"": " & expException.Message, expException)
        End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets values from Discount Type using a WHERE clause built from the provided
    ''' parameters, returning the results in a clsDtDiscountType DataTable.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, _
                                                ByVal scConnection As SqlConnection, _
                                                ByVal ParamArray aspParams() As SqlParameter) As clsDtDiscountType
        Using otiTrace As New TraceObject()
        Try
            Dim strSql As String
            Dim spSqlParameter As SqlParameter
            Dim alsParameters As List(Of String) = New List(Of String)()
            strSql = "SELECT " & _
            "[fldDiscountTypeID], " & _
            "[fldDiscountTypeDescription], " & _
            "[fldDiscountTypeActive], " & _
            "[fldDiscountTypePercentage], " & _
            "[DiscountTypeManagerOnly] " & _
            "FROM [DiscountType]"
            For Each spSqlParameter In aspParams
                If Not spSqlParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException(("Parameter name missing leading '@'. Parameter: " _
                                                    & spSqlParameter.ParameterName))
                Else
                    ' The choice is made per parameter from the runtime type of its Value, so one
                    ' call can mix LIKE and = conditions.
                    If (TypeOf (spSqlParameter.Value) Is String) Then
                        alsParameters.Add(("[" & (spSqlParameter.ParameterName.Trim("@"c) & ("] LIKE " & spSqlParameter.ParameterName))))
                    Else
                        alsParameters.Add(("[" & (spSqlParameter.ParameterName.Trim("@"c) & ("] = " & spSqlParameter.ParameterName))))
                    End If
                End If
            Next
            If (alsParameters.Count > 0) Then
                strSql = (strSql & (" WHERE " & Join(alsParameters.ToArray(), " AND ")))
            End If
            ' Appended after the WHERE clause. strOrderBy must be valid ORDER BY text.
            strSql = (strSql & (" ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)))
            ' With strOrderBy empty, (SELECT NULL) keeps the clause valid, so filtered rows come
            ' back in whatever order the server produces.
            Using cmd As New SqlCommand(strSql, scConnection)
                cmd.CommandTimeout = 60
                cmd.Parameters.AddRange(aspParams)
                Using daAdapter As New SqlDataAdapter(cmd)
                    Dim dtReturn As New clsDtDiscountType()
                    daAdapter.Fill(dtReturn)
                    Return dtReturn
                End Using
            End Using
        Catch expException As Threading.ThreadAbortException
            otiTrace.Exception(expException)
            Throw
        Catch expException As Exception
            otiTrace.Exception(expException)
            Throw New ApplicationException("clsDbDiscountType.GetDataTable: Error retrieving data from table ""DiscountType"": " & expException.Message, expException)
        End Try
        End Using
    End Function

#End Region

#Region " GetDataTable By "

    ''' <summary>
    ''' Gets values in Discount Type using the fldDiscountTypeID
    ''' and returns them as a clsDtDiscountType DataTable.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, _
                                        ByVal lngfldDiscountTypeID As Int64) As clsDtDiscountType
        Using otiTrace As New TraceObject()
        Try
            ' The key is compared through the @fldDiscountTypeID placeholder, so the SQL text
            ' stays fixed and only the parameter value changes between calls.
            Dim strSql As String = "SELECT " & _
            "[fldDiscountTypeID], " & _
            "[fldDiscountTypeDescription], " & _
            "[fldDiscountTypeActive], " & _
            "[fldDiscountTypePercentage], " & _
            "[DiscountTypeManagerOnly] " & _
            "FROM [DiscountType] " & _
            "WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

            Using cmd As New SqlCommand(strSql, scConnection)
                cmd.CommandTimeout = 60
                ' AddWithValue infers the SQL type from the Int64 argument, which gives BigInt; a
                ' key of 7 fetches the rows whose fldDiscountTypeID equals 7.
                cmd.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

                Using daAdapter As New SqlDataAdapter(cmd)

                    Dim dtReturn As New clsDtDiscountType()
                    ' A key with no matching row leaves the table empty rather than Nothing, so an
                    ' empty result is the not-found case.
                    daAdapter.Fill(dtReturn)

                    Return dtReturn
                End Using
            End Using
        Catch expException As Threading.ThreadAbortException
            otiTrace.Exception(expException)
            Throw

        Catch expException As Exception
            otiTrace.Exception(expException)
            Throw New ApplicationException("clsDbDiscountType.GetDataTable: Error retrieving data from table ""DiscountType"": " & expException.Message, expException)

        End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets values in Discount Type using the fldDiscountTypeID
    ''' and returns them as a clsDtDiscountType DataTable.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
                                            ByVal scConnection As SqlConnection, _
                                            ByVal lngfldDiscountTypeID As Int64) As clsDtDiscountType
        Using otiTrace As New TraceObject()
        Try
            ' The key filter comes before the caller's ORDER BY text; a key of 7 with strOrderBy
            ' empty ends the query in WHERE [fldDiscountTypeID] = @fldDiscountTypeID ORDER BY
            ' (SELECT NULL).
            Dim strSql As String = "SELECT " & _
            "[fldDiscountTypeID], " & _
            "[fldDiscountTypeDescription], " & _
            "[fldDiscountTypeActive], " & _
            "[fldDiscountTypePercentage], " & _
            "[DiscountTypeManagerOnly] " & _
            "FROM [DiscountType] " & _
            "WHERE [fldDiscountTypeID] = @fldDiscountTypeID " & _
            "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using cmd As New SqlCommand(strSql, scConnection)
                cmd.CommandTimeout = 60
                cmd.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

                Using daAdapter As New SqlDataAdapter(cmd)

                    Dim dtReturn As New clsDtDiscountType()
                    daAdapter.Fill(dtReturn)

                    Return dtReturn
                End Using
            End Using
        Catch expException As Threading.ThreadAbortException
            otiTrace.Exception(expException)
            Throw

        Catch expException As Exception
            otiTrace.Exception(expException)
            Throw New ApplicationException("clsDbDiscountType.GetDataTable: Error retrieving data from table ""DiscountType"": " & expException.Message, expException)

        End Try
        End Using
    End Function

#End Region

#Region " GetDataSet "

    ''' <summary>
    ''' Gets all records from Discount Type and returns them as a clsDsDiscountType DataSet.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsDiscountType
        Using otiTrace As New TraceObject()
        Try
            Dim strSql As String = "SELECT " & _
            "[fldDiscountTypeID], " & _
            "[fldDiscountTypeDescription], " & _
            "[fldDiscountTypeActive], " & _
            "[fldDiscountTypePercentage], " & _
            "[DiscountTypeManagerOnly] " & _
            "FROM [DiscountType]"

            Using cmd As New SqlCommand(strSql, scConnection)
                cmd.CommandTimeout = 60

                Using daAdapter As New SqlDataAdapter(cmd)

                    ' A new data set is created on each call, so results of separate calls never
                    ' share rows.
                    Dim dsReturn As New clsDsDiscountType()
                    ' The source table name "DiscountType" makes the adapter fill the data set's
                    ' table of that name, creating it if the data set has none.
                    daAdapter.Fill(dsReturn, "DiscountType")

                    Return dsReturn
                End Using
            End Using
        Catch expException As Threading.ThreadAbortException
            otiTrace.Exception(expException)
            Throw

        Catch expException As Exception
            otiTrace.Exception(expException)
            ' The DataSet methods share the GetDataSet prefix in the same way the DataTable
            ' methods share theirs.
            Throw New ApplicationException("clsDbDiscountType.GetDataSet: Error retrieving data from table ""DiscountType"": " & expException.Message, expException)

        End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets all records from Discount Type and returns them as a clsDsDiscountType DataSet.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                                          ByVal scConnection As SqlConnection) As clsDsDiscountType
        Using otiTrace As New TraceObject()
        Try
            ' Same ORDER BY rule as GetDataTableSort: an empty strOrderBy becomes (SELECT NULL),
            ' and any other text is placed after ORDER BY unchanged.
            Dim strSql As String = "SELECT " & _
            "[fldDiscountTypeID], " & _
            "[fldDiscountTypeDescription], " & _
            "[fldDiscountTypeActive], " & _
            "[fldDiscountTypePercentage], " & _
            "[DiscountTypeManagerOnly] " & _
            "FROM [DiscountType] " & _
            "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using cmd As New SqlCommand(strSql, scConnection)
                cmd.CommandTimeout = 60

                Using daAdapter As New SqlDataAdapter(cmd)

                    Dim dsReturn As New clsDsDiscountType()
                    daAdapter.Fill(dsReturn, "DiscountType")

                    Return dsReturn
                End Using
            End Using
        Catch expException As Threading.ThreadAbortException
            otiTrace.Exception(expException)
            Throw

        Catch expException As Exception
            otiTrace.Exception(expException)
            Throw New ApplicationException("clsDbDiscountType.GetDataSet: Error retrieving data from table ""DiscountType"": " & expException.Message, expException)

        End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets values from Discount Type using a WHERE clause built from the provided
    ''' parameters, returning the results in a clsDsDiscountType DataSet.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, _
                                      ByVal ParamArray aspParams() As SqlParameter) As clsDsDiscountType
        Using otiTrace As New TraceObject()
        Try
            Dim strSql As String
            Dim spSqlParameter As SqlParameter
            Dim alsParameters As List(Of String) = New List(Of String)()
            strSql = "SELECT " & _
            "[fldDiscountTypeID], " & _
            "[fldDiscountTypeDescription], " & _
            "[fldDiscountTypeActive], " & _
            "[fldDiscountTypePercentage], " & _
            "[DiscountTypeManagerOnly] " & _
            "FROM [DiscountType]"
            ' Builds equality conditions the same way as the DataTable parameter overload; a
            ' parameter named without @, such as fldDiscountTypeID, stops the call before any
            ' query runs.
            For Each spSqlParameter In aspParams
                If Not spSqlParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException(("Parameter name missing leading '@'. Parameter: " _
                                                    & spSqlParameter.ParameterName))
                Else
                    alsParameters.Add(("[" & (spSqlParameter.ParameterName.Trim("@"c) & ("] = " & spSqlParameter.ParameterName))))
                End If
            Next
            If (alsParameters.Count > 0) Then
                strSql = (strSql & (" WHERE " & Join(alsParameters.ToArray(), " AND ")))
            End If
            Using cmd As New SqlCommand(strSql, scConnection)
                cmd.CommandTimeout = 60
                ' Every placeholder in the WHERE text was built from one of these parameters, so
                ' each condition has a matching value once they are added.
                cmd.Parameters.AddRange(aspParams)
                Using daAdapter As New SqlDataAdapter(cmd)
                    Dim dsReturn As New clsDsDiscountType()
                    daAdapter.Fill(dsReturn, "DiscountType")
                    Return dsReturn
                End Using
            End Using
        Catch expException As Threading.ThreadAbortException
            otiTrace.Exception(expException)
            Throw
        Catch expException As Exception
            otiTrace.Exception(expException)
            Throw New ApplicationException("clsDbDiscountType.GetDataSet: Error retrieving data from table ""DiscountType"": " & expException.Message, expException)
        End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets values from Discount Type using a WHERE clause built from the provided
    ''' parameters, returning the results in a clsDsDiscountType DataSet.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                                          ByVal scConnection As SqlConnection, _
                                          ByVal ParamArray aspParams() As SqlParameter) As clsDsDiscountType
        Using otiTrace As New TraceObject()
        Try
            Dim strSql As String
            Dim spSqlParameter As SqlParameter
            Dim alsParameters As List(Of String) = New List(Of String)()
            strSql = "SELECT " & _
            "[fldDiscountTypeID], " & _
            "[fldDiscountTypeDescription], " & _
            "[fldDiscountTypeActive], " & _
            "[fldDiscountTypePercentage], " & _
            "[DiscountTypeManagerOnly] " & _
            "FROM [DiscountType]"
            For Each spSqlParameter In aspParams
                If Not spSqlParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException(("Parameter name missing leading '@'. Parameter: " _
                                                    & spSqlParameter.ParameterName))
                Else
                    alsParameters.Add(("[" & (spSqlParameter.ParameterName.Trim("@"c) & ("] = " & spSqlParameter.ParameterName))))
                End If
            Next
            If (alsParameters.Count > 0) Then
                strSql = (strSql & (" WHERE " & Join(alsParameters.ToArray(), " AND ")))
            End If
            ' With parameter @fldDiscountTypeActive and strOrderBy "[fldDiscountTypePercentage]
            ' DESC", the finished query ends in WHERE [fldDiscountTypeActive] =
            ' @fldDiscountTypeActive ORDER BY [fldDiscountTypePercentage] DESC.
            strSql = (strSql & (" ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)))
            Using cmd As New SqlCommand(strSql, scConnection)
                cmd.CommandTimeout = 60
                cmd.Parameters.AddRange(aspParams)
                Using daAdapter As New SqlDataAdapter(cmd)
                    Dim dsReturn As New clsDsDiscountType()
                    daAdapter.Fill(dsReturn, "DiscountType")
                    Return dsReturn
                End Using
            End Using
        Catch expException As Threading.ThreadAbortException
            otiTrace.Exception(expException)
            Throw
        Catch expException As Exception
            otiTrace.Exception(expException)
            Throw New ApplicationException("clsDbDiscountType.GetDataSet: Error retrieving data from table ""DiscountType"": " & expException.Message, expException)
        End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets values from Discount Type using a WHERE clause built from the provided
    ''' parameters, returning the results in a clsDsDiscountType DataSet.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, _
                                          ByVal ParamArray aspParams() As SqlParameter) As clsDsDiscountType
        Using otiTrace As New TraceObject()
        Try
            Dim strSql As String
            Dim spSqlParameter As SqlParameter
            Dim alsParameters As List(Of String) = New List(Of String)()
            strSql = "SELECT " & _
            "[fldDiscountTypeID], " & _
            "[fldDiscountTypeDescription], " & _
            "[fldDiscountTypeActive], " & _
            "[fldDiscountTypePercentage], " & _
            "[DiscountTypeManagerOnly] " & _
            "FROM [DiscountType]"
            For Each spSqlParameter In aspParams
                If Not spSqlParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException(("Parameter name missing leading '@'. Parameter: " _
                                                    & spSqlParameter.ParameterName))
                Else
                    ' As in GetDataTableLike, a String Value selects LIKE and any other Value
                    ' selects =, so the data set receives the same rows the matching DataTable
                    ' call would return.
                    If (TypeOf (spSqlParameter.Value) Is String) Then
                        alsParameters.Add(("[" & (spSqlParameter.ParameterName.Trim("@"c) & ("] LIKE " & spSqlParameter.ParameterName))))
                    Else
                        alsParameters.Add(("[" & (spSqlParameter.ParameterName.Trim("@"c) & ("] = " & spSqlParameter.ParameterName))))
                    End If
                End If
            Next
            If (alsParameters.Count > 0) Then
                strSql = (strSql & (" WHERE " & Join(alsParameters.ToArray(), " AND ")))
            End If
            Using cmd As New SqlCommand(strSql, scConnection)
                cmd.CommandTimeout = 60
                cmd.Parameters.AddRange(aspParams)
                Using daAdapter As New SqlDataAdapter(cmd)
                    Dim dsReturn As New clsDsDiscountType()
                    daAdapter.Fill(dsReturn, "DiscountType")
                    Return dsReturn
                End Using
            End Using
        Catch expException As Threading.ThreadAbortException
            otiTrace.Exception(expException)
            Throw
        Catch expException As Exception
            otiTrace.Exception(expException)
            Throw New ApplicationException("clsDbDiscountType.GetDataSet: Error retrieving data from table ""DiscountType"": " & expException.Message, expException)
        End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets values from Discount Type using a WHERE clause built from the provided
    ''' parameters, returning the results in a clsDsDiscountType DataSet.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, _
                                              ByVal scConnection As SqlConnection, _
                                              ByVal ParamArray aspParams() As SqlParameter) As clsDsDiscountType
        Using otiTrace As New TraceObject()
        Try
            Dim strSql As String
            Dim spSqlParameter As SqlParameter
            Dim alsParameters As List(Of String) = New List(Of String)()
            strSql = "SELECT " & _
            "[fldDiscountTypeID], " & _
            "[fldDiscountTypeDescription], " & _
            "[fldDiscountTypeActive], " & _
            "[fldDiscountTypePercentage], " & _
            "[DiscountTypeManagerOnly] " & _
            "FROM [DiscountType]"
            For Each spSqlParameter In aspParams
                If Not spSqlParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException(("Parameter name missing leading '@'. Parameter: " _
                                                    & spSqlParameter.ParameterName))
                Else
                    ' "%Manager%" on @fldDiscountTypeDescription plus a non-string value on
                    ' @DiscountTypeManagerOnly yields one LIKE and one = condition, joined by AND.
                    If (TypeOf (spSqlParameter.Value) Is String) Then
                        alsParameters.Add(("[" & (spSqlParameter.ParameterName.Trim("@"c) & ("] LIKE " & spSqlParameter.ParameterName))))
                    Else
                        alsParameters.Add(("[" & (spSqlParameter.ParameterName.Trim("@"c) & ("] = " & spSqlParameter.ParameterName))))
                    End If
                End If
            Next
            If (alsParameters.Count > 0) Then
                strSql = (strSql & (" WHERE " & Join(alsParameters.ToArray(), " AND ")))
            End If
            ' Appended last because ORDER BY must follow the WHERE clause.
            strSql = (strSql & (" ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)))
            ' The command, adapter and trace object are disposed as the Using blocks unwind,
            ' whether Fill succeeds or throws.
            Using cmd As New SqlCommand(strSql, scConnection)
                cmd.CommandTimeout = 60
                cmd.Parameters.AddRange(aspParams)
                Using daAdapter As New SqlDataAdapter(cmd)
                    Dim dsReturn As New clsDsDiscountType()
                    daAdapter.Fill(dsReturn, "DiscountType")
                    Return dsReturn
                End Using
            End Using
        Catch expException As Threading.ThreadAbortException
            otiTrace.Exception(expException)
            Throw
        Catch expException As Exception
            otiTrace.Exception(expException)
            Throw New ApplicationException("clsDbDiscountType.GetDataSet: Error retrieving data from table ""DiscountType"": " & expException.Message, expException)
        End Try
        End Using
    End Function

#End Region

#End Region

End Class
