' Runs SELECT queries against the ProductSuppliers table over a connection the caller supplies,
' and returns the rows in a clsDtProductSuppliers table or a clsDsProductSuppliers data set. Every
' method selects the same six columns. It then adds an optional WHERE clause, which is either a
' single ProductSuppliersID match or one condition per SqlParameter joined with AND; the "Like"
' variants use LIKE for string values. Some methods also append an ORDER BY taken from caller
' text. Each method runs its text through a SqlCommand with a 60-second timeout and a
' SqlDataAdapter, and returns the filled object. On failure it passes the exception to
' MethodTrace.Exception and rethrows it: a ThreadAbortException as it is, anything else wrapped in
' an ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductSuppliers
    ''' <summary>
    ''' Returns a typed table holding the rows that match every parameter, sorted by strOrderBy.
    ''' String values are compared with LIKE and all other values with equality. Each parameter
    ''' name, without its '@', is placed in brackets as a column name, so it must name a column of
    ''' ProductSuppliers. With no parameters the query returns every row.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDtProductSuppliers
        ' Using keeps MethodTrace alive for the whole call and disposes it on both normal and
        ' exceptional exit, after the catch handlers below have reported to it.
        Using MethodTrace As TraceObject = New TraceObject

            Try
                Dim strSQL As String
                Dim aCriteria As New List(Of String)

                ' Get all records from table.
                strSQL = "SELECT [ProductSuppliersID], " & _
                         "[fldProductCode], " & _
                         "[fldSupplierCode], " & _
                         "[ProductSuppliersOrder], " & _
                         "[ProductSuppliersCode], " & _
                         "[ProductSuppliersIsActive] " & _
                         "FROM [ProductSuppliers]"

                ' Each parameter becomes exactly one condition. The name is checked first because
                ' the '@' form is what the command text refers to, and stripping the '@' yields
                ' the column name.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        ' This throw is inside the Try, so the general catch below wraps it again.
                        ' Callers get the outer "Error retrieving data" ApplicationException, with
                        ' this one as its InnerException.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Only the runtime type of Value chooses the operator. A String goes to LIKE;
                    ' numbers, Guids, Booleans, DBNull and Nothing go to equality. For example,
                    ' @fldSupplierCode = "AB%" gives "[fldSupplierCode] LIKE @fldSupplierCode" and
                    ' matches every code starting with AB. Besides '%', T-SQL LIKE also treats '_'
                    ' and '[' as pattern characters.
                    If TypeOf spParam.Value Is String Then
                        ' String values use LIKE so the wildcard '%' (0 to many characters) can be used.
                        aCriteria.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Trim removes '@' from both ends of the name, so
                        ' "@ProductSuppliersIsActive" becomes "[ProductSuppliersIsActive] =
                        ' @ProductSuppliersIsActive".
                        aCriteria.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next spParam

                ' Without this guard, an empty parameter list would produce a bare " WHERE ". With
                ' two criteria, Join gives for example " WHERE [fldProductCode] LIKE
                ' @fldProductCode AND [ProductSuppliersIsActive] = @ProductSuppliersIsActive".
                If aCriteria.Count > 0 Then
                    strSQL &= " WHERE " & Join(aCriteria.ToArray, " AND ")
                End If

                ' strOrderBy is appended to the SQL text as given, after any WHERE clause, so it
                ' must be a complete ORDER BY list such as "[ProductSuppliersOrder],
                ' [fldSupplierCode] DESC".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' At this point the text ends in an ORDER BY. When strOrderBy is empty or Nothing,
                ' it becomes ORDER BY (SELECT NULL), which T-SQL accepts as an ordering on a
                ' constant, so the appended clause stays valid without imposing any real order.
                Using cmdTemp As New SqlCommand(strSQL, scConnection)
                    ' The timeout is in seconds, twice the SqlCommand default of 30, and it
                    ' governs the query that Fill runs.
                    cmdTemp.CommandTimeout = 60
                    ' AddRange adds the caller's SqlParameter objects to this command's
                    ' collection. A SqlParameter may belong to only one such collection, so each
                    ' call needs parameter instances that are not already attached to another
                    ' command.
                    cmdTemp.Parameters.AddRange(aspParams)
                    ' The adapter uses cmdTemp as its SelectCommand. Both are disposed by the
                    ' nested Using blocks after Fill has copied the rows out.
                    Using sdaTemp As New SqlDataAdapter(cmdTemp)
                        Dim dtTemp As New clsDtProductSuppliers

                        ' Fill opens scConnection if it is closed and closes it again afterwards,
                        ' and leaves an already open connection open, so callers may pass either
                        ' state. An empty result gives an empty table, not Nothing.
                        sdaTemp.Fill(dtTemp)
                        ' Assigning to the function name sets the return value. This line is
                        ' reached only when Fill succeeds, because every failure leaves through a
                        ' Throw.
                        GetDataTableLikeSort = dtTemp
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ' ThreadAbortException is caught before the general handler so that it is traced
                ' and rethrown unchanged rather than wrapped. Catch clauses are tested in order,
                ' so swapping the two would send it into the wrapping branch.
                MethodTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ' All other failures, including SqlException, timeouts and the '@' check above,
                ' are traced and then wrapped. The original exception is kept as InnerException,
                ' and its message is appended to the new one.
                MethodTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataTable: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns the rows whose ProductSuppliersID equals the given Guid as a typed table, with no
    ''' ORDER BY. If no row matches, the table is empty.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal guidProductSuppliersID As Guid) As clsDtProductSuppliers
        Using MethodTrace As TraceObject = New TraceObject

            Try
                Dim strSQL As String

                ' Get a specific record.
                strSQL = "SELECT [ProductSuppliersID], " & _
                         "[fldProductCode], " & _
                         "[fldSupplierCode], " & _
                         "[ProductSuppliersOrder], " & _
                         "[ProductSuppliersCode], " & _
                         "[ProductSuppliersIsActive] " & _
                         "FROM [ProductSuppliers] WHERE " & _
                         "[ProductSuppliersID] = @ProductSuppliersID"

                Using cmdTemp As New SqlCommand(strSQL, scConnection)
                    cmdTemp.CommandTimeout = 60
                    ' AddWithValue infers the SQL uniqueidentifier type from the Guid argument, so
                    ' no explicit SqlDbType is set. The name must match @ProductSuppliersID in the
                    ' text.
                    cmdTemp.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)
                    Using sdaTemp As New SqlDataAdapter(cmdTemp)
                        Dim dtTemp As New clsDtProductSuppliers

                        ' The connection is handled as in the other methods: Fill opens and closes
                        ' a closed connection itself.
                        sdaTemp.Fill(dtTemp)
                        GetDataTable = dtTemp
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                MethodTrace.Exception(ex)
                Throw
            Catch ex As Exception
                MethodTrace.Exception(ex)
                ' The wrapped message and InnerException follow the same pattern as the filtered
                ' overload above.
                Throw New ApplicationException("clsDbProductSuppliers.GetDataTable: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Runs the same single-ID lookup as GetDataTable, with ORDER BY added. Because the filter is
    ''' one ID value, the sort only affects the result when more than one row carries that ID.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidProductSuppliersID As Guid) As clsDtProductSuppliers
        Using MethodTrace As TraceObject = New TraceObject

            Try
                ' strOrderBy is joined straight into the text after the WHERE clause, so it must
                ' be a valid ORDER BY list. Empty or Nothing falls back to (SELECT NULL).
                Dim strSQL As String

                ' Get a specific record.
                strSQL = "SELECT [ProductSuppliersID], " & _
                         "[fldProductCode], " & _
                         "[fldSupplierCode], " & _
                         "[ProductSuppliersOrder], " & _
                         "[ProductSuppliersCode], " & _
                         "[ProductSuppliersIsActive] " & _
                         "FROM [ProductSuppliers] WHERE " & _
                         "[ProductSuppliersID] = @ProductSuppliersID " & _
                         "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdTemp As New SqlCommand(strSQL, scConnection)
                    cmdTemp.CommandTimeout = 60
                    ' This is the only parameter. strOrderBy cannot use it or any other parameter,
                    ' because it is part of the command text itself.
                    cmdTemp.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)
                    Using sdaTemp As New SqlDataAdapter(cmdTemp)
                        Dim dtTemp As New clsDtProductSuppliers

                        sdaTemp.Fill(dtTemp)
                        GetDataTableSort = dtTemp
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                MethodTrace.Exception(ex)
                Throw
            Catch ex As Exception
                MethodTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataTable: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns every row of ProductSuppliers in a clsDsProductSuppliers data set, with no filter
    ''' and no sort, so rows arrive in whatever order the server produces.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsProductSuppliers
        Using MethodTrace As TraceObject = New TraceObject

            Try
                Dim strSQL As String

                ' Get all records from table.
                strSQL = "SELECT [ProductSuppliersID], " & _
                         "[fldProductCode], " & _
                         "[fldSupplierCode], " & _
                         "[ProductSuppliersOrder], " & _
                         "[ProductSuppliersCode], " & _
                         "[ProductSuppliersIsActive] " & _
                         "FROM [ProductSuppliers]"

                Using cmdTemp As New SqlCommand(strSQL, scConnection)
                    cmdTemp.CommandTimeout = 60
                    Using sdaTemp As New SqlDataAdapter(cmdTemp)
                        Dim dsTemp As New clsDsProductSuppliers

                        ' The table name argument maps the result onto the data set table called
                        ' "ProductSuppliers". If the data set already has a table with that name
                        ' the rows go into it; otherwise Fill creates one under that name.
                        sdaTemp.Fill(dsTemp, "ProductSuppliers")
                        GetDataSet = dsTemp
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                MethodTrace.Exception(ex)
                Throw
            Catch ex As Exception
                MethodTrace.Exception(ex)
                ' Failures are wrapped the same way as in the table methods, but the message names
                ' GetDataSet.
                Throw New ApplicationException("clsDbProductSuppliers.GetDataSet: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns all rows in a data set sorted by strOrderBy, which the caller must supply as valid
    ''' ORDER BY text. Empty or Nothing gives no particular order.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsProductSuppliers
        Using MethodTrace As TraceObject = New TraceObject

            Try
                ' The ORDER BY follows FROM directly, because this overload has no WHERE clause.
                Dim strSQL As String

                ' Get all records from table.
                strSQL = "SELECT [ProductSuppliersID], " & _
                         "[fldProductCode], " & _
                         "[fldSupplierCode], " & _
                         "[ProductSuppliersOrder], " & _
                         "[ProductSuppliersCode], " & _
                         "[ProductSuppliersIsActive] " & _
                         "FROM [ProductSuppliers] " & _
                         "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdTemp As New SqlCommand(strSQL, scConnection)
                    cmdTemp.CommandTimeout = 60
                    Using sdaTemp As New SqlDataAdapter(cmdTemp)
                        Dim dsTemp As New clsDsProductSuppliers

                        ' Fill uses the same table name as the unsorted overload, so callers find
                        ' the rows in the same place whichever method they use.
                        sdaTemp.Fill(dsTemp, "ProductSuppliers")
                        GetDataSetSort = dsTemp
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                MethodTrace.Exception(ex)
                Throw
            Catch ex As Exception
                MethodTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataSet: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns a data set of the rows where every column named by a parameter equals its value,
    ''' including string values. A string such as "AB%" is matched literally here, with no wildcard
    ''' meaning, unlike in GetDataSetLike.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDsProductSuppliers
        Using MethodTrace As TraceObject = New TraceObject

            Try
                Dim strSQL As String
                Dim aCriteria As New List(Of String)

                ' Get all records from table.
                strSQL = "SELECT [ProductSuppliersID], " & _
                         "[fldProductCode], " & _
                         "[fldSupplierCode], " & _
                         "[ProductSuppliersOrder], " & _
                         "[ProductSuppliersCode], " & _
                         "[ProductSuppliersIsActive] " & _
                         "FROM [ProductSuppliers]"

                ' An empty ParamArray skips the loop and returns all rows. An explicit Nothing
                ' array makes For Each throw NullReferenceException, which the general catch
                ' wraps.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Example: a parameter "@fldProductCode" with value "P100" gives
                    ' "[fldProductCode] = @fldProductCode", so only rows whose code is exactly
                    ' P100 remain.
                    aCriteria.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next spParam

                If aCriteria.Count > 0 Then
                    strSQL &= " WHERE " & Join(aCriteria.ToArray, " AND ")
                End If

                Using cmdTemp As New SqlCommand(strSQL, scConnection)
                    cmdTemp.CommandTimeout = 60
                    ' The same instances that named the columns above supply the values. Their
                    ' names and the text therefore always agree, because the criteria were built
                    ' from those names.
                    cmdTemp.Parameters.AddRange(aspParams)
                    Using sdaTemp As New SqlDataAdapter(cmdTemp)
                        Dim dsTemp As New clsDsProductSuppliers

                        sdaTemp.Fill(dsTemp, "ProductSuppliers")
                        GetDataSet = dsTemp
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                MethodTrace.Exception(ex)
                Throw
            Catch ex As Exception
                MethodTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataSet: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Combines the equality filter with a sort. The WHERE clause is appended before ORDER BY
    ''' because T-SQL requires that order; reversing the two appends would produce invalid SQL.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDsProductSuppliers
        Using MethodTrace As TraceObject = New TraceObject

            Try
                Dim strSQL As String
                Dim aCriteria As New List(Of String)

                ' Get all records from table.
                strSQL = "SELECT [ProductSuppliersID], " & _
                         "[fldProductCode], " & _
                         "[fldSupplierCode], " & _
                         "[ProductSuppliersOrder], " & _
                         "[ProductSuppliersCode], " & _
                         "[ProductSuppliersIsActive] " & _
                         "FROM [ProductSuppliers]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aCriteria.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next spParam

                If aCriteria.Count > 0 Then
                    strSQL &= " WHERE " & Join(aCriteria.ToArray, " AND ")
                End If

                ' This runs whether or not any criteria were added. With no parameters the text
                ' becomes "FROM [ProductSuppliers] ORDER BY ...".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdTemp As New SqlCommand(strSQL, scConnection)
                    cmdTemp.CommandTimeout = 60
                    ' Parameters are attached only after the text is complete. A SqlCommand
                    ' resolves names at execution, so either order would work here.
                    cmdTemp.Parameters.AddRange(aspParams)
                    Using sdaTemp As New SqlDataAdapter(cmdTemp)
                        Dim dsTemp As New clsDsProductSuppliers

                        sdaTemp.Fill(dsTemp, "ProductSuppliers")
                        GetDataSetSort = dsTemp
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                MethodTrace.Exception(ex)
                Throw
            Catch ex As Exception
                MethodTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataSet: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns a data set using the same rules as GetDataTableLikeSort (LIKE for strings, equality
    ''' otherwise), without ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDsProductSuppliers
        Using MethodTrace As TraceObject = New TraceObject

            Try
                Dim strSQL As String
                Dim aCriteria As New List(Of String)

                ' Get all records from table.
                strSQL = "SELECT [ProductSuppliersID], " & _
                         "[fldProductCode], " & _
                         "[fldSupplierCode], " & _
                         "[ProductSuppliersOrder], " & _
                         "[ProductSuppliersCode], " & _
                         "[ProductSuppliersIsActive] " & _
                         "FROM [ProductSuppliers]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Parameters are tested one at a time, so a single call can mix operators. For
                    ' example, a String @fldSupplierCode and a Boolean @ProductSuppliersIsActive
                    ' give one LIKE condition and one equality condition.
                    If TypeOf spParam.Value Is String Then
                        ' String values use LIKE so the wildcard '%' (0 to many characters) can be used.
                        aCriteria.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aCriteria.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next spParam

                If aCriteria.Count > 0 Then
                    strSQL &= " WHERE " & Join(aCriteria.ToArray, " AND ")
                End If

                Using cmdTemp As New SqlCommand(strSQL, scConnection)
                    cmdTemp.CommandTimeout = 60
                    cmdTemp.Parameters.AddRange(aspParams)
                    Using sdaTemp As New SqlDataAdapter(cmdTemp)
                        Dim dsTemp As New clsDsProductSuppliers

                        ' All matching rows go into the data set table "ProductSuppliers", in
                        ' server order.
                        sdaTemp.Fill(dsTemp, "ProductSuppliers")
                        GetDataSetLike = dsTemp
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                MethodTrace.Exception(ex)
                Throw
            Catch ex As Exception
                MethodTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataSet: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns the LIKE/equality-filtered rows in a data set, sorted by strOrderBy. This is the
    ''' data-set counterpart of GetDataTableLikeSort.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDsProductSuppliers
        Using MethodTrace As TraceObject = New TraceObject

            Try
                Dim strSQL As String
                Dim aCriteria As New List(Of String)

                ' Get all records from table.
                strSQL = "SELECT [ProductSuppliersID], " & _
                         "[fldProductCode], " & _
                         "[fldSupplierCode], " & _
                         "[ProductSuppliersOrder], " & _
                         "[ProductSuppliersCode], " & _
                         "[ProductSuppliersIsActive] " & _
                         "FROM [ProductSuppliers]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        ' String values use LIKE so the wildcard '%' (0 to many characters) can be used.
                        aCriteria.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aCriteria.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next spParam

                If aCriteria.Count > 0 Then
                    strSQL &= " WHERE " & Join(aCriteria.ToArray, " AND ")
                End If

                ' ORDER BY comes after the WHERE clause built above. An empty strOrderBy gives
                ' ORDER BY (SELECT NULL), so the statement is always complete.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdTemp As New SqlCommand(strSQL, scConnection)
                    cmdTemp.CommandTimeout = 60
                    ' String parameters keep their '%' characters as part of the value, and the
                    ' server interprets them through LIKE.
                    cmdTemp.Parameters.AddRange(aspParams)
                    Using sdaTemp As New SqlDataAdapter(cmdTemp)
                        Dim dsTemp As New clsDsProductSuppliers

                        sdaTemp.Fill(dsTemp, "ProductSuppliers")
                        GetDataSetLikeSort = dsTemp
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                MethodTrace.Exception(ex)
                Throw
            Catch ex As Exception
                MethodTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataSet: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns the rows with the given ProductSuppliersID in a data set. This runs the same query
    ''' as the Guid overload of GetDataTable, but fills the "ProductSuppliers" table of a
    ''' clsDsProductSuppliers instead.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal guidProductSuppliersID As Guid) As clsDsProductSuppliers
        Using MethodTrace As TraceObject = New TraceObject

            Try
                Dim strSQL As String

                ' Get a specific record.
                strSQL = "SELECT [ProductSuppliersID], " & _
                         "[fldProductCode], " & _
                         "[fldSupplierCode], " & _
                         "[ProductSuppliersOrder], " & _
                         "[ProductSuppliersCode], " & _
                         "[ProductSuppliersIsActive] " & _
                         "FROM [ProductSuppliers] WHERE " & _
                         "[ProductSuppliersID] = @ProductSuppliersID"

                Using cmdTemp As New SqlCommand(strSQL, scConnection)
                    cmdTemp.CommandTimeout = 60
                    ' The Guid is passed as a parameter value rather than placed in the text, so
                    ' the query text is identical on every call.
                    cmdTemp.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)
                    Using sdaTemp As New SqlDataAdapter(cmdTemp)
                        Dim dsTemp As New clsDsProductSuppliers

                        sdaTemp.Fill(dsTemp, "ProductSuppliers")
                        GetDataSet = dsTemp
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                MethodTrace.Exception(ex)
                Throw
            Catch ex As Exception
                MethodTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataSet: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Runs the single-ID data-set lookup with an ORDER BY, built as in GetDataTableSort.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidProductSuppliersID As Guid) As clsDsProductSuppliers
        Using MethodTrace As TraceObject = New TraceObject

            Try
                Dim strSQL As String

                ' Get a specific record.
                strSQL = "SELECT [ProductSuppliersID], " & _
                         "[fldProductCode], " & _
                         "[fldSupplierCode], " & _
                         "[ProductSuppliersOrder], " & _
                         "[ProductSuppliersCode], " & _
                         "[ProductSuppliersIsActive] " & _
                         "FROM [ProductSuppliers] WHERE " & _
                         "[ProductSuppliersID] = @ProductSuppliersID " & _
                         "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdTemp As New SqlCommand(strSQL, scConnection)
                    cmdTemp.CommandTimeout = 60
                    ' The ORDER BY text is already in strSQL, and only the ID travels as a
                    ' parameter.
                    cmdTemp.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)
                    Using sdaTemp As New SqlDataAdapter(cmdTemp)
                        Dim dsTemp As New clsDsProductSuppliers

                        sdaTemp.Fill(dsTemp, "ProductSuppliers")
                        GetDataSetSort = dsTemp
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                MethodTrace.Exception(ex)
                Throw
            Catch ex As Exception
                MethodTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataSet: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Runs the same query and fill as the Guid overload of GetDataSet, and differs only in the
    ''' method name in its error message. It does not check how many rows came back, so the data set
    ''' may hold none or several.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal guidProductSuppliersID As Guid) As clsDsProductSuppliers
        Using MethodTrace As TraceObject = New TraceObject

            Try
                Dim strSQL As String

                ' Get a specific record.
                strSQL = "SELECT [ProductSuppliersID], " & _
                         "[fldProductCode], " & _
                         "[fldSupplierCode], " & _
                         "[ProductSuppliersOrder], " & _
                         "[ProductSuppliersCode], " & _
                         "[ProductSuppliersIsActive] " & _
                         "FROM [ProductSuppliers] WHERE " & _
                         "[ProductSuppliersID] = @ProductSuppliersID"

                Using cmdTemp As New SqlCommand(strSQL, scConnection)
                    cmdTemp.CommandTimeout = 60
                    ' A match depends only on ProductSuppliersID. None of the other columns are
                    ' filtered.
                    cmdTemp.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)
                    Using sdaTemp As New SqlDataAdapter(cmdTemp)
                        Dim dsTemp As New clsDsProductSuppliers

                        sdaTemp.Fill(dsTemp, "ProductSuppliers")
                        GetRecord = dsTemp
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                MethodTrace.Exception(ex)
                Throw
            Catch ex As Exception
                MethodTrace.Exception(ex)
                ' The message names GetRecord so that failures can be told apart from the
                ' GetDataSet overloads.
                Throw New ApplicationException("clsDbProductSuppliers.GetRecord: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Builds the equality-only filter in the same way as the parameter overload of GetDataSet. A
    ''' string containing '%' is compared literally.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDsProductSuppliers
        Using MethodTrace As TraceObject = New TraceObject

            Try
                Dim strSQL As String
                Dim aCriteria As New List(Of String)

                ' Get all records from table.
                strSQL = "SELECT [ProductSuppliersID], " & _
                         "[fldProductCode], " & _
                         "[fldSupplierCode], " & _
                         "[ProductSuppliersOrder], " & _
                         "[ProductSuppliersCode], " & _
                         "[ProductSuppliersIsActive] " & _
                         "FROM [ProductSuppliers]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Every condition uses "=". Use GetRecordLike when string values carry
                    ' wildcards.
                    aCriteria.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next spParam

                If aCriteria.Count > 0 Then
                    strSQL &= " WHERE " & Join(aCriteria.ToArray, " AND ")
                End If

                Using cmdTemp As New SqlCommand(strSQL, scConnection)
                    cmdTemp.CommandTimeout = 60
                    cmdTemp.Parameters.AddRange(aspParams)
                    Using sdaTemp As New SqlDataAdapter(cmdTemp)
                        Dim dsTemp As New clsDsProductSuppliers

                        sdaTemp.Fill(dsTemp, "ProductSuppliers")
                        GetRecord = dsTemp
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                MethodTrace.Exception(ex)
                Throw
            Catch ex As Exception
                MethodTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetRecord: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' The LIKE variant of GetRecord. It applies the same per-parameter rule as GetDataSetLike:
    ''' LIKE for String values, equality for everything else.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDsProductSuppliers
        Using MethodTrace As TraceObject = New TraceObject

            Try
                Dim strSQL As String
                Dim aCriteria As New List(Of String)

                ' Get all records from table.
                strSQL = "SELECT [ProductSuppliersID], " & _
                         "[fldProductCode], " & _
                         "[fldSupplierCode], " & _
                         "[ProductSuppliersOrder], " & _
                         "[ProductSuppliersCode], " & _
                         "[ProductSuppliersIsActive] " & _
                         "FROM [ProductSuppliers]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' A string parameter without wildcards still uses LIKE. It then matches close
                    ' to an exact comparison, except that '_' and '[' inside the value keep their
                    ' pattern meaning.
                    If TypeOf spParam.Value Is String Then
                        ' String values use LIKE so the wildcard '%' (0 to many characters) can be used.
                        aCriteria.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aCriteria.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next spParam

                If aCriteria.Count > 0 Then
                    strSQL &= " WHERE " & Join(aCriteria.ToArray, " AND ")
                End If

                Using cmdTemp As New SqlCommand(strSQL, scConnection)
                    cmdTemp.CommandTimeout = 60
                    cmdTemp.Parameters.AddRange(aspParams)
                    Using sdaTemp As New SqlDataAdapter(cmdTemp)
                        Dim dsTemp As New clsDsProductSuppliers

                        ' Matching rows go into the "ProductSuppliers" table of a new data set,
                        ' which is returned even when it is empty.
                        sdaTemp.Fill(dsTemp, "ProductSuppliers")
                        GetRecordLike = dsTemp
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                MethodTrace.Exception(ex)
                Throw
            Catch ex As Exception
                MethodTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetRecord: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try
        End Using
    End Function
End Class
