' Reads rows of the ProductSuppliers table into the typed classes clsDsProductSuppliers,
' clsDtProductSuppliers and clsDrProductSuppliers, and every query selects the same six columns.
' The GetDataSetSort, GetRecord and GetRecordLike methods open and close their own connection from
' g_strConnectionString. The GetDataRow and GetDataTable methods run on a connection the caller
' supplies and do not close or dispose it. Filters come from a Guid key or from SqlParameter
' arrays whose names, minus the '@', are used as column names and joined with AND, and any sort
' text must pass CheckOrderBy first. Each query method records failures on its TraceObject and
' rethrows them wrapped in an ApplicationException that names the method.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Threading


Partial Public NotInheritable Class clsDbProductSuppliers

#Region "GetDataSet"
    ''' <summary>
    ''' Returns the rows whose key equals guidProductSuppliersID, sorted by strOrderBy, in a new
    ''' dataset. CheckOrderBy runs while the query text is built inside the Try. A rejected sort
    ''' string therefore fails before any connection opens, and it reaches the caller wrapped like
    ''' any other error.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal guidProductSuppliersID As Guid) As clsDsProductSuppliers
        ' The trace object spans the whole method so that both catch blocks can record the
        ' exception on it before rethrowing. It is disposed when the function returns or throws.
        Using trcStack As TraceObject = New TraceObject()

            'Intialise variables
            Dim strSelect As String
            ' dsDataSet is assigned only inside the Try. Both catch blocks throw, so the Return
            ' after End Try is reached only once Fill has completed.
            Dim dsDataSet As clsDsProductSuppliers

            Try
                'Init variables
                strSelect = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] FROM [ProductSuppliers] WHERE [ProductSuppliersID] = @ProductSuppliersID ORDER BY " & CheckOrderBy(strOrderBy)

                'Setup connection object
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    ' The connection is opened before the adapter runs, so Fill uses it as it is.
                    ' The enclosing Using still closes and disposes it if Fill throws.
                    scConnection.Open()

                    'Setup command object
                    Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection)
                        ' CommandTimeout counts seconds. A query may run for up to a minute
                        ' instead of the SqlCommand default of 30 seconds; after that it fails
                        ' with a SqlException, which the general catch wraps.
                        scCommand.CommandTimeout = 60

                        'Add parameters
                        scCommand.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)

                        'Setup adapter object
                        Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                            'Setup dataset object
                            dsDataSet = New clsDsProductSuppliers()

                            'Fill data set
                            sdaDataAdapter.Fill(dsDataSet, "ProductSuppliers")
                        End Using
                    End Using

                    'Close connection
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trcStack.Exception(ex)
                ' ThreadAbortException is rethrown unchanged rather than wrapped, so an abort is
                ' not disguised as an ordinary ApplicationException. This catch must stay ahead of
                ' the general Exception catch, which would otherwise take it first.
                Throw
            Catch ex As Exception
                trcStack.Exception(ex)
                ' Wraps SQL errors, connection failures and the CheckOrderBy rejection alike. The
                ' original stays as InnerException, and its message is appended to the new text.
                Throw New ApplicationException("clsDbProductSuppliers.GetDataSet: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            ' When no row matches, the caller still gets a non-null dataset whose ProductSuppliers
            ' table is empty.
            Return dsDataSet
        End Using
    End Function

    ''' <summary>
    ''' Runs the same keyed lookup as GetDataSetSort but without ORDER BY. Fill creates the rows
    ''' under the table name ProductSuppliers in the typed dataset.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal guidProductSuppliersID As Guid) As clsDsProductSuppliers
        Using trcStack As TraceObject = New TraceObject()

            'Intialise variables
            Dim strSelect As String
            Dim dsDataSet As clsDsProductSuppliers

            Try
                'Init variables
                strSelect = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] FROM [ProductSuppliers] WHERE [ProductSuppliersID] = @ProductSuppliersID"

                'Setup connection object
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    ' The connection comes from g_strConnectionString on each call and lives only
                    ' for this query.
                    scConnection.Open()

                    'Setup command object
                    Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection)
                        scCommand.CommandTimeout = 60

                        'Add parameters
                        scCommand.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)

                        'Setup adapter object
                        Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                            'Setup dataset object
                            dsDataSet = New clsDsProductSuppliers()

                            'Fill data set
                            sdaDataAdapter.Fill(dsDataSet, "ProductSuppliers")
                        End Using
                    End Using

                    'Close connection
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trcStack.Exception(ex)
                Throw
            Catch ex As Exception
                trcStack.Exception(ex)
                ' The parameter overload uses the same message prefix, so it is the inner
                ' exception that tells the two overloads apart.
                Throw New ApplicationException("clsDbProductSuppliers.GetRecord: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            Return dsDataSet
        End Using
    End Function

    ''' <summary>
    ''' Builds an equality filter from the parameters and uses each parameter name, with its '@'
    ''' removed, as the column name. The same SqlParameter objects are then added to this command,
    ''' and ADO.NET refuses a parameter that already sits in another command's collection. Callers
    ''' must therefore pass parameters that are not attached to any other command.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsProductSuppliers
        Using trcStack As TraceObject = New TraceObject()

            'Intialise variables
            Dim strSelect As String
            Dim spParam As SqlParameter
            Dim lstParams As List(Of String)
            Dim dsDataSet As clsDsProductSuppliers

            Try
                'Init variables
                lstParams = New List(Of String)
                ' This base text has no WHERE clause; the loop below adds one only when parameters
                ' were passed.
                strSelect = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] FROM [ProductSuppliers]"
                For Each spParam In aspParams
                    ' A name without '@' would give a placeholder the command cannot bind, so it
                    ' is rejected here. Because the check is inside the Try, the general catch
                    ' rewraps it with the GetRecord prefix.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim("@"c) strips '@' from both ends, so "@fldSupplierCode" becomes
                    ' [fldSupplierCode] compared with the parameter itself. The value stays bound
                    ' rather than being written into the SQL text.
                    lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With @fldProductCode and @ProductSuppliersIsActive this appends " WHERE
                ' [fldProductCode] = @fldProductCode AND [ProductSuppliersIsActive] =
                ' @ProductSuppliersIsActive". An empty array adds nothing, and every row is
                ' returned.
                If lstParams.Count > 0 Then strSelect &= " WHERE " & Join(lstParams.ToArray(), " AND ")

                'Setup connection object
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    'Setup command object
                    Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection)
                        scCommand.CommandTimeout = 60

                        'Add parameters
                        scCommand.Parameters.AddRange(aspParams)

                        'Setup adapter object
                        Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                            'Setup dataset object
                            dsDataSet = New clsDsProductSuppliers()

                            'Fill data set
                            sdaDataAdapter.Fill(dsDataSet, "ProductSuppliers")
                        End Using
                    End Using

                    'Close connection
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trcStack.Exception(ex)
                Throw
            Catch ex As Exception
                trcStack.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetRecord: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            ' The dataset is returned even when no rows match; only its table is empty.
            Return dsDataSet
        End Using
    End Function

    ''' <summary>
    ''' Works like the parameter overload of GetRecord, except that a parameter whose Value is a
    ''' String is compared with LIKE. Callers put SQL wildcards into the value themselves, for
    ''' example "AB%" for codes beginning AB. A string without wildcards matches like a plain
    ''' comparison.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsProductSuppliers
        Using trcStack As TraceObject = New TraceObject()

            'Intialise variables
            Dim strSelect As String
            Dim spParam As SqlParameter
            Dim lstParams As List(Of String)
            Dim dsDataSet As clsDsProductSuppliers

            Try
                'Init variables
                lstParams = New List(Of String)
                strSelect = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] FROM [ProductSuppliers]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The test is made per parameter on its current Value. Guid, Integer, Boolean
                    ' and DBNull values are not Strings, so they fall through to '='. For example,
                    ' @fldSupplierCode = "S%" with @ProductSuppliersIsActive = True yields
                    ' "[fldSupplierCode] LIKE @fldSupplierCode AND [ProductSuppliersIsActive] =
                    ' @ProductSuppliersIsActive".
                    If TypeOf spParam.Value Is String Then
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' A DBNull value lands here as '='. Under the default ANSI_NULLS setting,
                        ' that comparison matches no row.
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' Plain and LIKE conditions are joined with AND alike, so a row must satisfy every
                ' one of them.
                If lstParams.Count > 0 Then strSelect &= " WHERE " & Join(lstParams.ToArray(), " AND ")

                'Setup connection object
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    'Setup command object
                    Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection)
                        scCommand.CommandTimeout = 60

                        'Add parameters
                        scCommand.Parameters.AddRange(aspParams)

                        'Setup adapter object
                        Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                            'Setup dataset object
                            dsDataSet = New clsDsProductSuppliers()

                            'Fill data set
                            sdaDataAdapter.Fill(dsDataSet, "ProductSuppliers")
                        End Using
                    End Using

                    'Close connection
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trcStack.Exception(ex)
                Throw
            Catch ex As Exception
                trcStack.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetRecord: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            Return dsDataSet
        End Using
    End Function
#End Region

#Region "GetDataRow"
    ''' <summary>
    ''' Returns the first row of an unfiltered SELECT, or Nothing when the table is empty. Without
    ''' ORDER BY, the server decides which row comes first. The caller's connection is not opened or
    ''' closed here: Fill opens a closed connection and closes it again, and it leaves an open one
    ''' open.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrProductSuppliers
        Using trcStack As TraceObject = New TraceObject()

            'Initialise Variables
            Dim drDataRow As clsDrProductSuppliers = Nothing
            Dim strSelect As String

            ' There is no connection Using here, so after a failure the caller's connection stays
            ' with the caller to close or dispose.
            Try
                'Init Variables
                strSelect = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] FROM [ProductSuppliers]"

                'Setup command object
                Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection)
                    ' The one-minute timeout applies to this command only, not to the caller's
                    ' connection.
                    scCommand.CommandTimeout = 60

                    'Setup adapter object
                    Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                        'Setup datatable object
                        Using dtDataTable As clsDtProductSuppliers = New clsDtProductSuppliers()

                            'Fill data table
                            sdaDataAdapter.Fill(dtDataTable)

                            'Set data row (if record exists)
                            If dtDataTable.Rows.Count > 0 Then drDataRow = CType(dtDataTable.Rows(0), clsDrProductSuppliers)
                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcStack.Exception(ex)
                Throw
            Catch ex As Exception
                trcStack.Exception(ex)
                ' Callers receive an ApplicationException, never Nothing, when the query fails.
                ' Nothing means only that no row was found.
                Throw New ApplicationException("clsDbProductSuppliers.GetDataRow: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            'Return record
            Return drDataRow
        End Using
    End Function

    ''' <summary>
    ''' Uses the same equality filter as the parameter overload of GetRecord, but on the caller's
    ''' connection, and keeps only the first row. Any further matches are dropped, so the parameters
    ''' should identify at most one row; the result is Nothing when none match.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrProductSuppliers
        Using trcStack As TraceObject = New TraceObject()

            'Initialise Variables
            Dim drDataRow As clsDrProductSuppliers = Nothing
            Dim strSelect As String
            Dim spParam As SqlParameter
            Dim lstParams As List(Of String)

            Try
                'Init Variables
                lstParams = New List(Of String)
                strSelect = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] FROM [ProductSuppliers]"
                For Each spParam In aspParams
                    ' The '@' check sits inside the Try, so a bad name surfaces as a wrapped
                    ' ApplicationException carrying the GetDataRow prefix.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters there is no WHERE clause, and this behaves like the
                ' connection-only overload.
                If lstParams.Count > 0 Then strSelect &= " WHERE " & Join(lstParams.ToArray(), " AND ")

                'Setup command object
                Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection)
                    scCommand.CommandTimeout = 60

                    'Add parameters
                    scCommand.Parameters.AddRange(aspParams)

                    'Setup adapter object
                    Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                        'Setup datatable object
                        Using dtDataTable As clsDtProductSuppliers = New clsDtProductSuppliers()

                            'Fill data table
                            sdaDataAdapter.Fill(dtDataTable)

                            'Set data row (if record exists)
                            If dtDataTable.Rows.Count > 0 Then drDataRow = CType(dtDataTable.Rows(0), clsDrProductSuppliers)
                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcStack.Exception(ex)
                Throw
            Catch ex As Exception
                trcStack.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataRow: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            'Return record
            Return drDataRow
        End Using
    End Function

    ''' <summary>
    ''' Works like the parameter overload of GetDataRow, but String values are compared with LIKE. A
    ''' wildcard pattern may match many rows, yet only the first one the server returns is kept.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrProductSuppliers
        Using trcStack As TraceObject = New TraceObject()

            'Initialise Variables
            Dim drDataRow As clsDrProductSuppliers = Nothing
            Dim strSelect As String
            Dim spParam As SqlParameter
            Dim lstParams As List(Of String)

            Try
                'Init Variables
                lstParams = New List(Of String)
                strSelect = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] FROM [ProductSuppliers]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The choice between LIKE and '=' follows the runtime type of each Value, not
                    ' its SqlDbType.
                    If TypeOf spParam.Value Is String Then
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstParams.Count > 0 Then strSelect &= " WHERE " & Join(lstParams.ToArray(), " AND ")

                'Setup command object
                Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection)
                    scCommand.CommandTimeout = 60

                    'Add parameters
                    scCommand.Parameters.AddRange(aspParams)

                    'Setup adapter object
                    Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                        'Setup datatable object
                        Using dtDataTable As clsDtProductSuppliers = New clsDtProductSuppliers()

                            'Fill data table
                            sdaDataAdapter.Fill(dtDataTable)

                            'Set data row (if record exists)
                            If dtDataTable.Rows.Count > 0 Then drDataRow = CType(dtDataTable.Rows(0), clsDrProductSuppliers)
                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcStack.Exception(ex)
                Throw
            Catch ex As Exception
                trcStack.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataRow: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            'Return record
            Return drDataRow
        End Using
    End Function

    ''' <summary>
    ''' Looks up one record by its key on the caller's connection. The result is Nothing when the
    ''' key is absent.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal guidProductSuppliersID As Guid) As clsDrProductSuppliers
        Using trcStack As TraceObject = New TraceObject()

            'Initialise Variables
            Dim drDataRow As clsDrProductSuppliers = Nothing
            Dim strSelect As String

            ' Validation of the arguments is left to the database; an invalid connection shows up
            ' here as a wrapped ApplicationException.
            Try
                'Init Variables
                strSelect = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] FROM [ProductSuppliers] WHERE [ProductSuppliersID] = @ProductSuppliersID"

                'Setup command object
                Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection)
                    scCommand.CommandTimeout = 60

                    'Add parameters
                    scCommand.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)

                    'Setup adapter object
                    Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                        'Setup datatable object
                        Using dtDataTable As clsDtProductSuppliers = New clsDtProductSuppliers()

                            'Fill data table
                            sdaDataAdapter.Fill(dtDataTable)

                            'Set data row (if record exists)
                            If dtDataTable.Rows.Count > 0 Then drDataRow = CType(dtDataTable.Rows(0), clsDrProductSuppliers)
                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcStack.Exception(ex)
                Throw
            Catch ex As Exception
                trcStack.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataRow: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            'Return record
            Return drDataRow
        End Using
    End Function
#End Region

#Region "GetDataTable"
    ''' <summary>
    ''' Returns every row of ProductSuppliers in a new typed table. The rows come in the order the
    ''' server produces, because no ORDER BY is given.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtProductSuppliers
        Using trcStack As TraceObject = New TraceObject()

            'Initialise Variables
            Dim strSelect As String
            Dim dtDataTable As clsDtProductSuppliers

            Try
                'Init Variables
                strSelect = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] FROM [ProductSuppliers]"

                'Setup command object
                Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection)
                    scCommand.CommandTimeout = 60

                    'Setup adapter object
                    Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                        'Setup datatable object
                        dtDataTable = New clsDtProductSuppliers()

                        'Fill data table
                        sdaDataAdapter.Fill(dtDataTable)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcStack.Exception(ex)
                Throw
            Catch ex As Exception
                trcStack.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataTable: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            ' An empty table yields an empty but non-null clsDtProductSuppliers.
            Return dtDataTable
        End Using
    End Function
    ''' <summary>
    ''' Returns every row sorted by strOrderBy. The sort text is spliced into the SQL only after
    ''' CheckOrderBy accepts it, for example "fldSupplierCode DESC, ProductSuppliersOrder".
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtProductSuppliers
        Using trcStack As TraceObject = New TraceObject()

            'Initialise Variables
            Dim strSelect As String
            Dim dtDataTable As clsDtProductSuppliers

            ' CheckOrderBy is called while building the query inside this Try, so a rejected sort
            ' is wrapped with the GetDataTable prefix.
            Try
                'Init Variables
                strSelect = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] FROM [ProductSuppliers] ORDER BY " & CheckOrderBy(strOrderBy)

                'Setup command object
                Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection)
                    scCommand.CommandTimeout = 60

                    'Setup adapter object
                    Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                        'Setup datatable object
                        dtDataTable = New clsDtProductSuppliers()

                        'Fill data table
                        sdaDataAdapter.Fill(dtDataTable)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcStack.Exception(ex)
                Throw
            Catch ex As Exception
                trcStack.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataTable: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            Return dtDataTable
        End Using
    End Function

    ''' <summary>
    ''' Filters with AND-joined equality conditions built from the parameter names and returns all
    ''' matching rows. With no parameters, the whole table is returned.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtProductSuppliers
        Using trcStack As TraceObject = New TraceObject()

            'Initialise Variables
            Dim strSelect As String
            Dim spParam As SqlParameter
            Dim lstParams As List(Of String)
            Dim dtDataTable As clsDtProductSuppliers

            Try
                'Init Variables
                lstParams = New List(Of String)
                strSelect = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] FROM [ProductSuppliers]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Each condition binds its own parameter, so one parameter per column is expected.
                ' Two parameters with the same name would produce a duplicate placeholder.
                If lstParams.Count > 0 Then strSelect &= " WHERE " & Join(lstParams.ToArray(), " AND ")

                'Setup command object
                Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection)
                    scCommand.CommandTimeout = 60

                    'Add parameters
                    scCommand.Parameters.AddRange(aspParams)

                    'Setup adapter object
                    Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                        'Setup datatable object
                        dtDataTable = New clsDtProductSuppliers()

                        'Fill data table
                        sdaDataAdapter.Fill(dtDataTable)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcStack.Exception(ex)
                Throw
            Catch ex As Exception
                trcStack.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataTable: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            Return dtDataTable
        End Using
    End Function

    ''' <summary>
    ''' Filters as in the parameter overload of GetDataTable and then sorts. The WHERE clause has to
    ''' be appended before ORDER BY, because SQL accepts ORDER BY only after WHERE.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtProductSuppliers
        Using trcStack As TraceObject = New TraceObject()

            'Initialise Variables
            Dim strSelect As String
            Dim spParam As SqlParameter
            Dim lstParams As List(Of String)
            Dim dtDataTable As clsDtProductSuppliers

            Try
                'Init Variables
                lstParams = New List(Of String)
                strSelect = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] FROM [ProductSuppliers]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstParams.Count > 0 Then strSelect &= " WHERE " & Join(lstParams.ToArray(), " AND ")
                ' With @fldProductCode and the sort "ProductSuppliersOrder" the tail becomes "
                ' WHERE [fldProductCode] = @fldProductCode ORDER BY ProductSuppliersOrder". With
                ' no parameters, only the ORDER BY is added.
                strSelect &= " ORDER BY " & CheckOrderBy(strOrderBy)

                'Setup command object
                Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection)
                    scCommand.CommandTimeout = 60

                    'Add parameters
                    scCommand.Parameters.AddRange(aspParams)

                    'Setup adapter object
                    Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                        'Setup datatable object
                        dtDataTable = New clsDtProductSuppliers()

                        'Fill data table
                        sdaDataAdapter.Fill(dtDataTable)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcStack.Exception(ex)
                Throw
            Catch ex As Exception
                trcStack.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataTable: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            Return dtDataTable
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows that match, using LIKE for String values and '=' for every other value,
    ''' joined with AND.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtProductSuppliers
        Using trcStack As TraceObject = New TraceObject()

            'Initialise Variables
            Dim strSelect As String
            Dim spParam As SqlParameter
            Dim lstParams As List(Of String)
            Dim dtDataTable As clsDtProductSuppliers

            Try
                'Init Variables
                lstParams = New List(Of String)
                strSelect = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] FROM [ProductSuppliers]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' A String value without wildcards still matches only equal text. Callers add
                    ' '%' or '_' themselves to widen the match.
                    If TypeOf spParam.Value Is String Then
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstParams.Count > 0 Then strSelect &= " WHERE " & Join(lstParams.ToArray(), " AND ")

                'Setup command object
                Using scCommand As SqlCommand = New SqlCommand(strSelect, scConnection)
                    scCommand.CommandTimeout = 60

                    'Add parameters
                    scCommand.Parameters.AddRange(aspParams)

                    'Setup adapter object
                    Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                        'Setup datatable object
                        dtDataTable = New clsDtProductSuppliers()

                        'Fill data table
                        sdaDataAdapter.Fill(dtDataTable)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcStack.Exception(ex)
                Throw
            Catch ex As Exception
                trcStack.Exception(ex)
                Throw New ApplicationException("clsDbProductSuppliers.GetDataTable: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
            End Try

            Return dtDataTable
        End Using
    End Function
#End Region

#Region "Helpers"
    ''' <summary>
    ''' Accepts one or more comma-separated names made of letters, digits, underscores, brackets and
    ''' dots, each optionally followed by ASC or DESC in any case. "fldSupplierCode desc,
    ''' [ProductSuppliersOrder]" passes. "fldProductCode; DELETE" fails on the ';', and "(SELECT 1)"
    ''' fails on the parentheses. Empty or all-blank text fails because at least one name is
    ''' required.
    ''' </summary>
    Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
        'Allow only column names with an optional direction, separated by commas
        If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*[\w\[\]\.]+(\s+(ASC|DESC))?(\s*,\s*[\w\[\]\.]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
            ' Nothing concatenates as empty text in Visual Basic, so a null sort builds this
            ' message without a NullReferenceException. The calling method then wraps the
            ' exception.
            Throw New ApplicationException("Invalid sort order: " & strOrderBy)
        End If
        ' The input is returned unchanged, surrounding whitespace included, so accepted text
        ' enters the query exactly as it was passed.
        Return strOrderBy
    End Function
#End Region

End Class
