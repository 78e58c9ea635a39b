Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbGiftCard


#Region "SELECT: GetTable"
    ''' <exclude />
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtGiftCard

        ' Returns every GiftCard row whose columns equal all the supplied parameters. Each
        ' parameter's name, minus the '@', is used as the column name. With no parameters there is
        ' no WHERE clause and the whole table comes back. A filter that matches nothing returns an
        ' empty clsDtGiftCard, not an error. Fill opens scConnection if it is closed and closes it
        ' again afterwards; a connection that is already open is left open.
        Using opPerformanceAnalysis As TraceObject = New TraceObject()

            ' Every step that can fail sits inside this Try, including the name check below. Apart
            ' from a thread abort, a caller therefore always gets an ApplicationException with the
            ' original error as InnerException.
            Try

                Dim strSelect As String

                Dim strWhere As New List(Of String)

                ' Specify the SQL SELECT statement to get the record.
                strSelect = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" _
                    & " FROM [GiftCard]"

                ' If Nothing is passed explicitly for the ParamArray, this loop throws
                ' NullReferenceException, which is wrapped below. A call with no parameter
                ' arguments gives an empty array and no filter.
                For Each spParam As SqlParameter In aspParams
                    ' The parameter name is reused as the SQL placeholder. Without the '@', the
                    ' statement would hold a bare word instead of a parameter reference and the
                    ' server would reject it.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Example: a parameter named "@Code" becomes "[Code] = @Code". Trim strips '@'
                    ' from both ends, so the rest of the name must be exactly the column name. The
                    ' same SqlParameter objects are then added to the command. A SqlParameter
                    ' still held by another command's collection, including one left from an
                    ' earlier call here, makes AddRange throw ArgumentException. Callers should
                    ' therefore build new parameter objects for each call.
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If strWhere.Count > 0 Then
                    ' Conditions are joined with AND, so a row must satisfy every parameter.
                    ' Example: "@Code" and "@Active" give "WHERE [Code] = @Code AND [Active] =
                    ' @Active".
                    strSelect += " WHERE " & Join(strWhere.ToArray(), " AND ")
                End If

                ' Retrieve the requested record from the database.
                Using scCommand As New SqlCommand(strSelect, scConnection)

                    ' Set the command timeout.
                    scCommand.CommandTimeout = 60

                    ' Add parameter(s) to the command.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create a DataAdapter so as to fill the specified table with
                    ' the requested record from the database.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create a DataTable that will be used to store a row 
                        ' from the database.
                        Dim dt As New clsDtGiftCard

                        ' Execute the SQL statement and fill the DataTable with 
                        ' the record retrieved from the database.
                        sdaAdapter.Fill(dt)

                        ' Return the DataTable with the requested record to the
                        ' calling procedure.
                        Return dt

                    End Using

                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                ' This handler must come before Catch ex As Exception. The first matching Catch
                ' wins, so otherwise an abort would be wrapped in ApplicationException like an
                ' ordinary error. The bare Throw keeps the original exception and its stack trace.
                opPerformanceAnalysis.Exception(exThreadAbortException)
                ' Mono's SQLClient implementation apparently throws a  
                ' ThreadAbortException inbetween a Try...Finally (instead of  
                ' within it), making it necessary for us to trap it, even though we 
                ' don't explicitly catch it...
                Throw

            Catch ex As Exception
                ' The original error is kept as InnerException and its message is appended.
                ' Example: a query running past the 60-second CommandTimeout surfaces as
                ' "clsDbGiftCard.GetDataTable: Error retrieving data from table "GiftCard": "
                ' followed by the SqlException text.
                opPerformanceAnalysis.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataTable: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

        End Using

    End Function


    ''' <exclude />
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtGiftCard

        ' Same equality filter as GetDataTable, with strOrderBy appended to the statement to sort
        ' the rows.
        Using opPerformanceAnalysis As TraceObject = New TraceObject()

            Try

                Dim strSelect As String

                Dim strWhere As New List(Of String)

                ' Specify the SQL SELECT statement to get the record.
                strSelect = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" _
                    & " FROM [GiftCard]"

                For Each spParam As SqlParameter In aspParams
                    ' A missing '@' throws here, inside the Try, so it reaches the caller wrapped
                    ' in ApplicationException.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' "@Active" becomes "[Active] = @Active"; the rest of the name must match a
                    ' column exactly.
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If strWhere.Count > 0 Then
                    strSelect += " WHERE " & Join(strWhere.ToArray(), " AND ")
                End If

                ' This must follow the WHERE clause, because SQL requires ORDER BY after it.
                ' strOrderBy is inserted as written, not as a parameter, so it must be a valid
                ' ORDER BY list such as "[Code] DESC, [Created]".
                strSelect += " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Retrieve the requested record from the database.
                Using scCommand As New SqlCommand(strSelect, scConnection)

                    ' Set the command timeout.
                    scCommand.CommandTimeout = 60

                    ' Add parameter(s) to the command.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create a DataAdapter so as to fill the specified table with
                    ' the requested record from the database.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create a DataTable that will be used to store a row 
                        ' from the database.
                        Dim dt As New clsDtGiftCard

                        ' Execute the SQL statement and fill the DataTable with 
                        ' the record retrieved from the database.
                        sdaAdapter.Fill(dt)

                        ' Return the DataTable with the requested record to the
                        ' calling procedure.
                        Return dt

                    End Using

                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                ' Must stay ahead of the general Catch so an abort is rethrown unwrapped.
                opPerformanceAnalysis.Exception(exThreadAbortException)
                ' Mono's SQLClient implementation apparently throws a  
                ' ThreadAbortException inbetween a Try...Finally (instead of  
                ' within it), making it necessary for us to trap it, even though we 
                ' don't explicitly catch it...
                Throw

            Catch ex As Exception
                opPerformanceAnalysis.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataTable: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

        End Using

    End Function


    ''' <exclude />
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtGiftCard

        ' String-valued parameters are matched with LIKE and all others with "=", and every
        ' condition must hold. Without parameters the whole table is returned.
        Using opPerformanceAnalysis As TraceObject = New TraceObject()

            Try

                Dim strSelect As String

                Dim strWhere As New List(Of String)

                ' Specify the SQL SELECT statement to get the record.
                strSelect = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" _
                    & " FROM [GiftCard]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The test looks at the runtime type of Value. Wildcards must be part of the
                    ' value: "@Code" set to "AB%" matches codes beginning with "AB", while a value
                    ' with no % or _ acts like an equality test. A value of Nothing or
                    ' DBNull.Value is not a String, so it gets "= @Name". Under SQL Server's
                    ' default ANSI_NULLS setting, that condition matches no rows.
                    If TypeOf spParam.Value Is String _
                    Then
                        strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Numbers, dates and Booleans are compared exactly. Example: an Integer
                        ' "@GiftCardID" gives "[GiftCardID] = @GiftCardID".
                        strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If strWhere.Count > 0 Then
                    ' Example: "@Code" = "AB%" and "@Active" = True give "WHERE [Code] LIKE @Code
                    ' AND [Active] = @Active".
                    strSelect += " WHERE " & Join(strWhere.ToArray(), " AND ")
                End If

                ' Retrieve the requested record from the database.
                Using scCommand As New SqlCommand(strSelect, scConnection)

                    ' Set the command timeout.
                    scCommand.CommandTimeout = 60

                    ' Add parameter(s) to the command.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create a DataAdapter so as to fill the specified table with
                    ' the requested record from the database.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create a DataTable that will be used to store a row 
                        ' from the database.
                        Dim dt As New clsDtGiftCard

                        ' Execute the SQL statement and fill the DataTable with 
                        ' the record retrieved from the database.
                        sdaAdapter.Fill(dt)

                        ' Return the DataTable with the requested record to the
                        ' calling procedure.
                        Return dt

                    End Using

                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                opPerformanceAnalysis.Exception(exThreadAbortException)
                ' Mono's SQLClient implementation apparently throws a  
                ' ThreadAbortException inbetween a Try...Finally (instead of  
                ' within it), making it necessary for us to trap it, even though we 
                ' don't explicitly catch it...
                Throw

            Catch ex As Exception
                opPerformanceAnalysis.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataTable: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

        End Using

    End Function


    ''' <exclude />
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtGiftCard

        ' Combines the LIKE/equality filter of GetDataTableLike with the ORDER BY text of
        ' GetDataTableSort.
        Using opPerformanceAnalysis As TraceObject = New TraceObject()

            Try

                Dim strSelect As String

                Dim strWhere As New List(Of String)

                ' Specify the SQL SELECT statement to get the record.
                strSelect = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" _
                    & " FROM [GiftCard]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Only String values get LIKE, so the caller puts any % or _ wildcards into
                    ' the value itself.
                    If TypeOf spParam.Value Is String _
                    Then
                        strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If strWhere.Count > 0 Then
                    strSelect += " WHERE " & Join(strWhere.ToArray(), " AND ")
                End If

                ' Appended after WHERE. strOrderBy is raw SQL text.
                strSelect += " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Retrieve the requested record from the database.
                Using scCommand As New SqlCommand(strSelect, scConnection)

                    ' Set the command timeout.
                    scCommand.CommandTimeout = 60

                    ' Add parameter(s) to the command.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create a DataAdapter so as to fill the specified table with
                    ' the requested record from the database.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create a DataTable that will be used to store a row 
                        ' from the database.
                        Dim dt As New clsDtGiftCard

                        ' Execute the SQL statement and fill the DataTable with 
                        ' the record retrieved from the database.
                        sdaAdapter.Fill(dt)

                        ' Return the DataTable with the requested record to the
                        ' calling procedure.
                        Return dt

                    End Using

                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                ' Kept before the general Catch so the abort is not wrapped.
                opPerformanceAnalysis.Exception(exThreadAbortException)
                ' Mono's SQLClient implementation apparently throws a  
                ' ThreadAbortException inbetween a Try...Finally (instead of  
                ' within it), making it necessary for us to trap it, even though we 
                ' don't explicitly catch it...
                Throw

            Catch ex As Exception
                opPerformanceAnalysis.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataTable: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

        End Using

    End Function


    ''' <exclude />
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal intGiftCardID As Integer) As clsDtGiftCard

        ' Fetches by ID alone. The Integer is bound as @GiftCardID, so no name check or WHERE
        ' building is needed. An ID with no matching row, such as zero, gives an empty table.
        Using opPerformanceAnalysis As TraceObject = New TraceObject()

            Try

                Dim strSelect As String

                ' Specify the SQL SELECT statement to get the record.
                strSelect = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" _
                    & " FROM [GiftCard]" _
                    & " WHERE [GiftCardID] = @GiftCardID"

                ' Retrieve the requested record from the database.
                Using scCommand As New SqlCommand(strSelect, scConnection)

                    ' Set the command timeout.
                    scCommand.CommandTimeout = 60

                    ' Add parameter(s) to the command.
                    scCommand.Parameters.AddWithValue("@GiftCardID", intGiftCardID)

                    ' Create a DataAdapter so as to fill the specified table with
                    ' the requested record from the database.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create a DataTable that will be used to store a row 
                        ' from the database.
                        Dim dt As New clsDtGiftCard

                        ' Execute the SQL statement and fill the DataTable with 
                        ' the record retrieved from the database.
                        sdaAdapter.Fill(dt)

                        ' Return the DataTable with the requested record to the
                        ' calling procedure.
                        Return dt

                    End Using

                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                opPerformanceAnalysis.Exception(exThreadAbortException)
                ' Mono's SQLClient implementation apparently throws a  
                ' ThreadAbortException inbetween a Try...Finally (instead of  
                ' within it), making it necessary for us to trap it, even though we 
                ' don't explicitly catch it...
                Throw

            Catch ex As Exception
                opPerformanceAnalysis.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataTable: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

        End Using

    End Function


    ''' <exclude />
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal intGiftCardID As Integer) As clsDtGiftCard

        ' Filters on one ID and sorts by strOrderBy. strOrderBy goes into the statement as written
        ' and must be a valid ORDER BY list.
        Using opPerformanceAnalysis As TraceObject = New TraceObject()

            Try

                Dim strSelect As String

                ' Specify the SQL SELECT statement to get the record.
                strSelect = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" _
                    & " FROM [GiftCard]" _
                    & " WHERE [GiftCardID] = @GiftCardID" _
                    & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Retrieve the requested record from the database.
                Using scCommand As New SqlCommand(strSelect, scConnection)

                    ' Set the command timeout.
                    scCommand.CommandTimeout = 60

                    ' Add parameter(s) to the command.
                    scCommand.Parameters.AddWithValue("@GiftCardID", intGiftCardID)

                    ' Create a DataAdapter so as to fill the specified table with
                    ' the requested record from the database.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create a DataTable that will be used to store a row 
                        ' from the database.
                        Dim dt As New clsDtGiftCard

                        ' Execute the SQL statement and fill the DataTable with 
                        ' the record retrieved from the database.
                        sdaAdapter.Fill(dt)

                        ' Return the DataTable with the requested record to the
                        ' calling procedure.
                        Return dt

                    End Using

                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                opPerformanceAnalysis.Exception(exThreadAbortException)
                ' Mono's SQLClient implementation apparently throws a  
                ' ThreadAbortException inbetween a Try...Finally (instead of  
                ' within it), making it necessary for us to trap it, even though we 
                ' don't explicitly catch it...
                Throw

            Catch ex As Exception
                opPerformanceAnalysis.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataTable: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

        End Using

    End Function

#End Region

#Region "SELECT: GetDataSet"
    ''' <exclude />
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsGiftCard
        ' Loads the whole table, unfiltered, into a clsDsGiftCard. Fill(ds, "GiftCard") puts the
        ' rows into the dataset table named "GiftCard". If the dataset has no table of that name,
        ' Fill creates a separate untyped one. That name must therefore match the typed table.
        Using opPerformanceAnalysis As TraceObject = New TraceObject()

            Try

                Dim strSelect As String

                ' Specify the SQL SELECT statement to get the record.
                strSelect = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" _
                    & " FROM [GiftCard]"

                ' Retrieve the requested record from the database.
                Using scCommand As New SqlCommand(strSelect, scConnection)

                    ' Set the command timeout.
                    scCommand.CommandTimeout = 60

                    ' Create a DataAdapter so as to fill the specified table with
                    ' the requested record from the database.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create a DataSet that will be used to store a row 
                        ' from the database.
                        Dim ds As New clsDsGiftCard

                        ' Execute the SQL statement and fill the DataSet with 
                        ' the record retrieved from the database.
                        sdaAdapter.Fill(ds, "GiftCard")

                        ' Return the DataSet with the requested record to the
                        ' calling procedure.
                        Return ds

                    End Using

                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                opPerformanceAnalysis.Exception(exThreadAbortException)
                ' Mono's SQLClient implementation apparently throws a  
                ' ThreadAbortException inbetween a Try...Finally (instead of  
                ' within it), making it necessary for us to trap it, even though we 
                ' don't explicitly catch it...
                Throw

            Catch ex As Exception
                opPerformanceAnalysis.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataSet: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

        End Using

    End Function


    ''' <exclude />
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsGiftCard
        ' Whole table into the dataset, sorted by strOrderBy. That text is inserted as written, so
        ' it must be a valid ORDER BY list.
        Using opPerformanceAnalysis As TraceObject = New TraceObject()

            Try

                Dim strSelect As String

                ' Specify the SQL SELECT statement to get the record.
                strSelect = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" _
                    & " FROM [GiftCard]" _
                    & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Retrieve the requested record from the database.
                Using scCommand As New SqlCommand(strSelect, scConnection)

                    ' Set the command timeout.
                    scCommand.CommandTimeout = 60

                    ' Create a DataAdapter so as to fill the specified table with
                    ' the requested record from the database.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create a DataSet that will be used to store a row 
                        ' from the database.
                        Dim ds As New clsDsGiftCard

                        ' Execute the SQL statement and fill the DataSet with 
                        ' the record retrieved from the database.
                        sdaAdapter.Fill(ds, "GiftCard")

                        ' Return the DataSet with the requested record to the
                        ' calling procedure.
                        Return ds

                    End Using

                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                opPerformanceAnalysis.Exception(exThreadAbortException)
                ' Mono's SQLClient implementation apparently throws a  
                ' ThreadAbortException inbetween a Try...Finally (instead of  
                ' within it), making it necessary for us to trap it, even though we 
                ' don't explicitly catch it...
                Throw

            Catch ex As Exception
                opPerformanceAnalysis.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataSet: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

        End Using

    End Function


    ''' <exclude />
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsGiftCard

        ' Dataset counterpart of GetDataTable(params): an equality filter joined with AND, with
        ' the rows loaded into the "GiftCard" table. No parameters means no filter. A SqlParameter
        ' still held by another command's collection makes AddRange throw.
        Using opPerformanceAnalysis As TraceObject = New TraceObject()

            Try

                Dim strSelect As String

                Dim strWhere As New List(Of String)

                ' Specify the SQL SELECT statement to get the record.
                strSelect = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" _
                    & " FROM [GiftCard]"

                For Each spParam As SqlParameter In aspParams
                    ' The name doubles as the placeholder, so it must start with '@'. The
                    ' exception raised here is wrapped by the Catch below.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' "@Code" becomes "[Code] = @Code".
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If strWhere.Count > 0 Then
                    strSelect += " WHERE " & Join(strWhere.ToArray(), " AND ")
                End If

                ' Retrieve the requested record from the database.
                Using scCommand As New SqlCommand(strSelect, scConnection)

                    ' Set the command timeout.
                    scCommand.CommandTimeout = 60

                    ' Add parameter(s) to the command.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create a DataAdapter so as to fill the specified table with
                    ' the requested record from the database.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create a DataSet that will be used to store a row 
                        ' from the database.
                        Dim ds As New clsDsGiftCard

                        ' Execute the SQL statement and fill the DataSet with 
                        ' the record retrieved from the database.
                        sdaAdapter.Fill(ds, "GiftCard")

                        ' Return the DataSet with the requested record to the
                        ' calling procedure.
                        Return ds

                    End Using

                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                opPerformanceAnalysis.Exception(exThreadAbortException)
                ' Mono's SQLClient implementation apparently throws a  
                ' ThreadAbortException inbetween a Try...Finally (instead of  
                ' within it), making it necessary for us to trap it, even though we 
                ' don't explicitly catch it...
                Throw

            Catch ex As Exception
                opPerformanceAnalysis.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataSet: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

        End Using

    End Function


    ''' <exclude />
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsGiftCard

        ' Equality filter plus ORDER BY, loaded into the dataset. strOrderBy is appended after the
        ' WHERE clause as raw text.
        Using opPerformanceAnalysis As TraceObject = New TraceObject()

            Try

                Dim strSelect As String

                Dim strWhere As New List(Of String)

                ' Specify the SQL SELECT statement to get the record.
                strSelect = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" _
                    & " FROM [GiftCard]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If strWhere.Count > 0 Then
                    strSelect += " WHERE " & Join(strWhere.ToArray(), " AND ")
                End If

                ' Must come after the WHERE clause.
                strSelect += " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Retrieve the requested record from the database.
                Using scCommand As New SqlCommand(strSelect, scConnection)

                    ' Set the command timeout.
                    scCommand.CommandTimeout = 60

                    ' Add parameter(s) to the command.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create a DataAdapter so as to fill the specified table with
                    ' the requested record from the database.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create a DataSet that will be used to store a row 
                        ' from the database.
                        Dim ds As New clsDsGiftCard

                        ' Execute the SQL statement and fill the DataSet with 
                        ' the record retrieved from the database.
                        sdaAdapter.Fill(ds, "GiftCard")

                        ' Return the DataSet with the requested record to the
                        ' calling procedure.
                        Return ds

                    End Using

                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                opPerformanceAnalysis.Exception(exThreadAbortException)
                ' Mono's SQLClient implementation apparently throws a  
                ' ThreadAbortException inbetween a Try...Finally (instead of  
                ' within it), making it necessary for us to trap it, even though we 
                ' don't explicitly catch it...
                Throw

            Catch ex As Exception
                opPerformanceAnalysis.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataSet: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

        End Using

    End Function


    ''' <exclude />
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsGiftCard

        ' Dataset counterpart of GetDataTableLike. String values use LIKE with caller-supplied
        ' wildcards; everything else uses "=".
        Using opPerformanceAnalysis As TraceObject = New TraceObject()

            Try

                Dim strSelect As String

                Dim strWhere As New List(Of String)

                ' Specify the SQL SELECT statement to get the record.
                strSelect = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" _
                    & " FROM [GiftCard]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Nothing or DBNull.Value is not a String and falls to "=", which matches no
                    ' rows under default NULL handling.
                    If TypeOf spParam.Value Is String _
                    Then
                        strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If strWhere.Count > 0 Then
                    strSelect += " WHERE " & Join(strWhere.ToArray(), " AND ")
                End If

                ' Retrieve the requested record from the database.
                Using scCommand As New SqlCommand(strSelect, scConnection)

                    ' Set the command timeout.
                    scCommand.CommandTimeout = 60

                    ' Add parameter(s) to the command.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create a DataAdapter so as to fill the specified table with
                    ' the requested record from the database.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create a DataSet that will be used to store a row 
                        ' from the database.
                        Dim ds As New clsDsGiftCard

                        ' Execute the SQL statement and fill the DataSet with 
                        ' the record retrieved from the database.
                        sdaAdapter.Fill(ds, "GiftCard")

                        ' Return the DataSet with the requested record to the
                        ' calling procedure.
                        Return ds

                    End Using

                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                opPerformanceAnalysis.Exception(exThreadAbortException)
                ' Mono's SQLClient implementation apparently throws a  
                ' ThreadAbortException inbetween a Try...Finally (instead of  
                ' within it), making it necessary for us to trap it, even though we 
                ' don't explicitly catch it...
                Throw

            Catch ex As Exception
                opPerformanceAnalysis.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataSet: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

        End Using

    End Function


    ''' <exclude />
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsGiftCard

        ' LIKE/equality filter plus ORDER BY, loaded into the dataset's "GiftCard" table.
        Using opPerformanceAnalysis As TraceObject = New TraceObject()

            Try

                Dim strSelect As String

                Dim strWhere As New List(Of String)

                ' Specify the SQL SELECT statement to get the record.
                strSelect = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" _
                    & " FROM [GiftCard]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Only a String value gets LIKE, so "AB%" matches codes beginning with "AB".
                    If TypeOf spParam.Value Is String _
                    Then
                        strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If strWhere.Count > 0 Then
                    strSelect += " WHERE " & Join(strWhere.ToArray(), " AND ")
                End If

                ' strOrderBy is raw SQL text placed after the WHERE clause and must be an
                ' ORDER BY list.
                strSelect += " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Retrieve the requested record from the database.
                Using scCommand As New SqlCommand(strSelect, scConnection)

                    ' Set the command timeout.
                    scCommand.CommandTimeout = 60

                    ' Add parameter(s) to the command.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create a DataAdapter so as to fill the specified table with
                    ' the requested record from the database.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create a DataSet that will be used to store a row 
                        ' from the database.
                        Dim ds As New clsDsGiftCard

                        ' Execute the SQL statement and fill the DataSet with 
                        ' the record retrieved from the database.
                        sdaAdapter.Fill(ds, "GiftCard")

                        ' Return the DataSet with the requested record to the
                        ' calling procedure.
                        Return ds

                    End Using

                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                opPerformanceAnalysis.Exception(exThreadAbortException)
                ' Mono's SQLClient implementation apparently throws a  
                ' ThreadAbortException inbetween a Try...Finally (instead of  
                ' within it), making it necessary for us to trap it, even though we 
                ' don't explicitly catch it...
                Throw

            Catch ex As Exception
                opPerformanceAnalysis.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataSet: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

        End Using

    End Function


    ''' <exclude />
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal intGiftCardID As Integer) As clsDsGiftCard

        ' Loads the row with the given ID into the dataset. An unknown ID leaves the "GiftCard"
        ' table empty rather than raising an error.
        Using opPerformanceAnalysis As TraceObject = New TraceObject()

            Try

                Dim strSelect As String

                ' Specify the SQL SELECT statement to get the record.
                strSelect = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" _
                    & " FROM [GiftCard]" _
                    & " WHERE [GiftCardID] = @GiftCardID"

                ' Retrieve the requested record from the database.
                Using scCommand As New SqlCommand(strSelect, scConnection)

                    ' Set the command timeout.
                    scCommand.CommandTimeout = 60

                    ' Add parameter(s) to the command.
                    scCommand.Parameters.AddWithValue("@GiftCardID", intGiftCardID)

                    ' Create a DataAdapter so as to fill the specified table with
                    ' the requested record from the database.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create a DataSet that will be used to store a row 
                        ' from the database.
                        Dim ds As New clsDsGiftCard

                        ' Execute the SQL statement and fill the DataSet with 
                        ' the record retrieved from the database.
                        sdaAdapter.Fill(ds, "GiftCard")

                        ' Return the DataSet with the requested record to the
                        ' calling procedure.
                        Return ds

                    End Using

                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                opPerformanceAnalysis.Exception(exThreadAbortException)
                ' Mono's SQLClient implementation apparently throws a  
                ' ThreadAbortException inbetween a Try...Finally (instead of  
                ' within it), making it necessary for us to trap it, even though we 
                ' don't explicitly catch it...
                Throw

            Catch ex As Exception
                opPerformanceAnalysis.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataSet: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

        End Using

    End Function


    ''' <exclude />
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal intGiftCardID As Integer) As clsDsGiftCard

        ' Filters on one ID and sorts by strOrderBy, which is inserted as written and must be a
        ' valid ORDER BY list.
        Using opPerformanceAnalysis As TraceObject = New TraceObject()

            Try

                Dim strSelect As String

                ' Specify the SQL SELECT statement to get the record.
                strSelect = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" _
                    & " FROM [GiftCard]" _
                    & " WHERE [GiftCardID] = @GiftCardID" _
                    & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Retrieve the requested record from the database.
                Using scCommand As New SqlCommand(strSelect, scConnection)

                    ' Set the command timeout.
                    scCommand.CommandTimeout = 60

                    ' Add parameter(s) to the command.
                    scCommand.Parameters.AddWithValue("@GiftCardID", intGiftCardID)

                    ' Create a DataAdapter so as to fill the specified table with
                    ' the requested record from the database.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create a DataSet that will be used to store a row 
                        ' from the database.
                        Dim ds As New clsDsGiftCard

                        ' Execute the SQL statement and fill the DataSet with 
                        ' the record retrieved from the database.
                        sdaAdapter.Fill(ds, "GiftCard")

                        ' Return the DataSet with the requested record to the
                        ' calling procedure.
                        Return ds

                    End Using

                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                opPerformanceAnalysis.Exception(exThreadAbortException)
                ' Mono's SQLClient implementation apparently throws a  
                ' ThreadAbortException inbetween a Try...Finally (instead of  
                ' within it), making it necessary for us to trap it, even though we 
                ' don't explicitly catch it...
                Throw

            Catch ex As Exception
                opPerformanceAnalysis.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataSet: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <exclude />
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal intGiftCardID As Integer) As clsDsGiftCard

        ' Runs the same query as GetDataSet(scConnection, intGiftCardID), but errors are labelled
        ' GetRecord. No matching row gives a dataset with an empty "GiftCard" table, so callers
        ' must check the row count rather than expect an exception.
        Using opPerformanceAnalysis As TraceObject = New TraceObject()

            Try

                Dim strSelect As String

                ' Specify the SQL SELECT statement to get the record.
                strSelect = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active]" _
                    & " FROM [GiftCard]" _
                    & " WHERE [GiftCardID] = @GiftCardID"

                ' Retrieve the requested record from the database.
                Using scCommand As New SqlCommand(strSelect, scConnection)

                    ' Set the command timeout.
                    scCommand.CommandTimeout = 60

                    ' Add parameter(s) to the command.
                    scCommand.Parameters.AddWithValue("@GiftCardID", intGiftCardID)

                    ' Create a DataAdapter so as to fill the specified table with
                    ' the requested record from the database.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create a DataSet that will be used to store a row 
                        ' from the database.
                        Dim ds As New clsDsGiftCard

                        ' Execute the SQL statement and fill the DataSet with 
                        ' the record retrieved from the database.
                        sdaAdapter.Fill(ds, "GiftCard")

                        ' Return the DataSet with the requested record to the
                        ' calling procedure.
                        Return ds

                    End Using

                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                ' Ordered before the general Catch so a thread abort passes through unwrapped.
                opPerformanceAnalysis.Exception(exThreadAbortException)
                ' Mono's SQLClient implementation apparently throws a  
                ' ThreadAbortException inbetween a Try...Finally (instead of  
                ' within it), making it necessary for us to trap it, even though we 
                ' don't explicitly catch it...
                Throw

            Catch ex As Exception
                opPerformanceAnalysis.Exception(ex)
                ' The prefix names GetRecord, so a failure here can be told apart from the
                ' GetDataSet overloads.
                Throw New ApplicationException("clsDbGiftCard.GetRecord: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)

            End Try

        End Using

    End Function


#End Region


End Class
