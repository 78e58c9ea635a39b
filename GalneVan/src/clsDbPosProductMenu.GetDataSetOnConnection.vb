' Reads rows of the PosProductMenu table over a SqlConnection supplied by the caller, returning
' them in the typed containers clsDtPosProductMenu or clsDsPosProductMenu. Every method follows
' the same path: build the SQL text, create a SqlCommand with a 60-second timeout, bind any
' parameters, let a SqlDataAdapter fill a new container, and return it. The variants differ in
' whether they filter by a single ProductMenuGuid, by caller-supplied SqlParameters matched with =
' or LIKE, or not at all, and in whether they add an ORDER BY. All of them select the same
' eighteen columns in the same order, so a column change must be made in every query string.
' Failures are passed to a TraceObject and then rethrown.
Imports System.Data.Sql
Imports System.Data.SqlTypes

Imports System.Data.SqlClient
Imports GalneVan.clsDbPosProductMenu


Partial Public NotInheritable Class clsDbPosProductMenu

#Region "Data Functions"

    ''' <summary>
    ''' Looks up one menu entry by its key and returns it as a typed DataTable, not a DataSet. If no
    ''' row has that Guid, the table comes back empty rather than Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection _
               , ByVal guidProductMenuGuid As Guid) As clsDtPosProductMenu
        Using objPerfTrace As New TraceObject()
            Try
                Dim strSql As String
                ' The column list and its order are repeated word for word in every method below,
                ' and the typed containers are filled from them, so all copies have to change
                ' together.
                strSql = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu] WHERE [ProductMenuGuid] = @ProductMenuGuid"
                Using scComm As New SqlCommand(strSql, scConnection)
                    ' Sixty seconds, double the SqlCommand default of 30, applies to this query
                    ' only.
                    scComm.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the value, so a Guid is sent as
                    ' uniqueidentifier and compared with the key column without conversion.
                    scComm.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)
                    Using sdaAdapter As New SqlDataAdapter(scComm)
                        Dim dt As clsDtPosProductMenu = New clsDtPosProductMenu()
                        ' If the connection is closed, Fill opens it and closes it again
                        ' afterwards; if the caller already opened it, it stays open, so the
                        ' caller owns the connection's lifetime either way.
                        sdaAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                ' A thread abort is handed to the trace object and then rethrown unchanged, so it
                ' is not wrapped in the ApplicationException below.
                objPerfTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                ' Any other failure, including a closed or broken connection or a SQL error, is
                ' handed to the trace object and then rethrown as an ApplicationException. The
                ' text names the table, and the original exception is kept as InnerException so
                ' callers can still read the SqlException details.
                Throw New ApplicationException("clsDbPosProductMenu.GetDataTable: Error retrieving data from table ""PosProductMenu"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same query as GetDataTable, but sorted. strOrderBy is inserted into the SQL text as written,
    ''' so it must be a valid ORDER BY list such as "[ProductMenuPage], [ProductMenuYPos]".
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection _
               , ByVal guidProductMenuGuid As Guid) As clsDtPosProductMenu
        Using objPerfTrace As New TraceObject()
            Try
                Dim strSql As String
                ' An ORDER BY needs at least one expression. When strOrderBy is Nothing or empty,
                ' "(SELECT NULL)" keeps the statement valid while imposing no particular order, so
                ' the rows come back in whatever order the server chooses.
                strSql = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu] WHERE [ProductMenuGuid] = @ProductMenuGuid ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scComm As New SqlCommand(strSql, scConnection)
                    scComm.CommandTimeout = 60
                    scComm.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)
                    Using sdaAdapter As New SqlDataAdapter(scComm)
                        Dim dt As clsDtPosProductMenu = New clsDtPosProductMenu()
                        ' The typed DataTable is filled directly, so the method returns no DataSet
                        ' or table name.
                        sdaAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                objPerfTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataTable: Error retrieving data from table ""PosProductMenu"": " + ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Returns every row of PosProductMenu with no filter and no defined order. An empty table
    ''' yields a DataSet whose PosProductMenu table has zero rows.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsPosProductMenu
        Using objPerfTrace As New TraceObject()
            Try
                Dim strSql As String
                strSql = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"
                Using scComm As New SqlCommand(strSql, scConnection)
                    scComm.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scComm)
                        Dim ds As clsDsPosProductMenu = New clsDsPosProductMenu()
                        ' Rows are loaded into the DataSet table named "PosProductMenu". Callers
                        ' read the results through that name, so it must match the table name that
                        ' clsDsPosProductMenu defines.
                        sdaAdapter.Fill(ds, "PosProductMenu")
                        Return ds
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                objPerfTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataSet: Error retrieving data from table ""PosProductMenu"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same as the unfiltered GetDataSet, with strOrderBy appended as the ORDER BY list; an empty
    ''' strOrderBy falls back to "(SELECT NULL)", meaning no defined order.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsPosProductMenu
        Using objPerfTrace As New TraceObject()
            Try
                Dim strSql As String
                ' For example, strOrderBy "[ProductMenuPage], [ProductMenuYPos] DESC" makes the
                ' statement end in "FROM [PosProductMenu] ORDER BY [ProductMenuPage],
                ' [ProductMenuYPos] DESC".
                strSql = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu] ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scComm As New SqlCommand(strSql, scConnection)
                    scComm.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scComm)
                        Dim ds As clsDsPosProductMenu = New clsDsPosProductMenu()
                        sdaAdapter.Fill(ds, "PosProductMenu")
                        Return ds
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                objPerfTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataSet: Error retrieving data from table ""PosProductMenu"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds an equality filter from the parameters themselves: each parameter's name, minus the
    ''' '@', is used as the column name, and all conditions are joined with AND. With no parameters
    ''' the WHERE clause is left out and every row is returned.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection _
               , ByVal ParamArray aspParams() As SqlParameter) As clsDsPosProductMenu
        Using objPerfTrace As New TraceObject()
            Try
                Dim strSql As String
                Dim lWhereClauses As New List(Of String)
                Dim spParam As SqlParameter
                strSql = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"
                For Each spParam In aspParams
                    ' This check runs before any SQL is sent. A name without '@' throws here, and
                    ' the catch below wraps that error in a second ApplicationException.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    ' For example, a parameter named "@ProductMenuPage" with value 3 adds
                    ' "[ProductMenuPage] = @ProductMenuPage", so every name must match a column of
                    ' PosProductMenu or the server rejects the query.
                    lWhereClauses.Add("[" + spParam.ParameterName.Trim("@") + "] = " + spParam.ParameterName)
                Next
                If lWhereClauses.Count > 0 Then
                    ' Two parameters, @ProductMenuPage and @ProductMenuParentGuid, give " WHERE
                    ' [ProductMenuPage] = @ProductMenuPage AND [ProductMenuParentGuid] =
                    ' @ProductMenuParentGuid".
                    strSql += " WHERE " + Join(lWhereClauses.ToArray, " AND ")
                End If
                Using scComm As New SqlCommand(strSql, scConnection)
                    scComm.CommandTimeout = 60
                    ' The caller's SqlParameter objects are added to this command themselves, not
                    ' copies. ADO.NET refuses to put one SqlParameter into a second parameter
                    ' collection, so each call should get parameter objects that were not already
                    ' used on another command.
                    scComm.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scComm)
                        Dim ds As clsDsPosProductMenu = New clsDsPosProductMenu()
                        sdaAdapter.Fill(ds, "PosProductMenu")
                        ' The filled DataSet holds only the rows that satisfy every condition. It
                        ' may be empty, and it may hold many rows if the filter columns are not
                        ' unique.
                        Return ds
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                objPerfTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataSet: Error retrieving data from table ""PosProductMenu"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the parameter filter of the GetDataSet overload above with an ORDER BY. SQL
    ''' requires WHERE to come before ORDER BY, which is why the sort text is appended only after
    ''' the conditions have been joined.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection _
               , ByVal ParamArray aspParams() As SqlParameter) As clsDsPosProductMenu
        Using objPerfTrace As New TraceObject()
            Try
                Dim strSql As String
                Dim lWhereClauses As New List(Of String)
                Dim spParam As SqlParameter
                strSql = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    lWhereClauses.Add("[" + spParam.ParameterName.Trim("@") + "] = " + spParam.ParameterName)
                Next
                If lWhereClauses.Count > 0 Then
                    strSql += " WHERE " + Join(lWhereClauses.ToArray, " AND ")
                End If
                ' With no parameters and strOrderBy "[ProductMenuText]", the statement becomes
                ' "... FROM [PosProductMenu] ORDER BY [ProductMenuText]". With both empty, it ends
                ' "ORDER BY (SELECT NULL)".
                strSql += " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scComm As New SqlCommand(strSql, scConnection)
                    scComm.CommandTimeout = 60
                    ' The parameters are added to the command only after the SQL text is complete.
                    ' The SQL is not checked against the parameters until the command runs inside
                    ' Fill.
                    scComm.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scComm)
                        Dim ds As clsDsPosProductMenu = New clsDsPosProductMenu()
                        sdaAdapter.Fill(ds, "PosProductMenu")
                        Return ds
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                objPerfTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataSet: Error retrieving data from table ""PosProductMenu"": " + ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Works like the parameter-filtered GetDataSet, but each condition is chosen from the
    ''' parameter's current Value: string values are compared with LIKE, and all other values with
    ''' =.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection _
               , ByVal ParamArray aspParams() As SqlParameter) As clsDsPosProductMenu
        Using objPerfTrace As New TraceObject()
            Try
                Dim strSql As String
                Dim lWhereClauses As New List(Of String)
                Dim spParam As SqlParameter
                strSql = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    ' TypeOf is False for Nothing and for DBNull.Value, so such parameters get
                    ' "=". In SQL, "= NULL" matches no rows, so a null value filters everything
                    ' out rather than being ignored.
                    If TypeOf spParam.Value Is String Then
                        ' LIKE only acts as a pattern if the caller puts wildcards in the value.
                        ' For example, "@ProductMenuText" = "Cof%" matches "Coffee" and "Cofe",
                        ' while a value with no % or _ matches only that text. A parameter whose
                        ' value is a string but whose column is numeric is still given LIKE.
                        lWhereClauses.Add("[" + spParam.ParameterName.Trim("@") + "] LIKE " + spParam.ParameterName)
                    Else
                        lWhereClauses.Add("[" + spParam.ParameterName.Trim("@") + "] = " + spParam.ParameterName)
                    End If
                Next
                If lWhereClauses.Count > 0 Then
                    ' Mixed example: @ProductMenuText "Tea%" and @ProductMenuPage 2 give " WHERE
                    ' [ProductMenuText] LIKE @ProductMenuText AND [ProductMenuPage] =
                    ' @ProductMenuPage".
                    strSql += " WHERE " + Join(lWhereClauses.ToArray, " AND ")
                End If
                Using scComm As New SqlCommand(strSql, scConnection)
                    scComm.CommandTimeout = 60
                    scComm.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scComm)
                        Dim ds As clsDsPosProductMenu = New clsDsPosProductMenu()
                        sdaAdapter.Fill(ds, "PosProductMenu")
                        Return ds
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                objPerfTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataSet: Error retrieving data from table ""PosProductMenu"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same as GetDataSetLike, with strOrderBy appended after the WHERE clause. An empty sort falls
    ''' back to "(SELECT NULL)", meaning no defined order.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection _
               , ByVal ParamArray aspParams() As SqlParameter) As clsDsPosProductMenu
        Using objPerfTrace As New TraceObject()
            Try
                Dim strSql As String
                Dim lWhereClauses As New List(Of String)
                Dim spParam As SqlParameter
                strSql = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    ' The choice between LIKE and = is made once, while the SQL text is built.
                    ' Changing a parameter's Value afterwards does not change the operator used.
                    If TypeOf spParam.Value Is String Then
                        lWhereClauses.Add("[" + spParam.ParameterName.Trim("@") + "] LIKE " + spParam.ParameterName)
                    Else
                        lWhereClauses.Add("[" + spParam.ParameterName.Trim("@") + "] = " + spParam.ParameterName)
                    End If
                Next
                If lWhereClauses.Count > 0 Then
                    strSql += " WHERE " + Join(lWhereClauses.ToArray, " AND ")
                End If
                ' The ORDER BY has to follow the WHERE clause, so it is appended only after the
                ' conditions are joined, as in GetDataSetSort.
                strSql += " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scComm As New SqlCommand(strSql, scConnection)
                    scComm.CommandTimeout = 60
                    scComm.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scComm)
                        Dim ds As clsDsPosProductMenu = New clsDsPosProductMenu()
                        sdaAdapter.Fill(ds, "PosProductMenu")
                        Return ds
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                objPerfTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataSet: Error retrieving data from table ""PosProductMenu"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the same keyed lookup as GetDataTable, but returns the row inside a DataSet under the
    ''' "PosProductMenu" table name. That table is empty if the Guid does not exist.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection _
               , ByVal guidProductMenuGuid As Guid) As clsDsPosProductMenu
        Using objPerfTrace As New TraceObject()
            Try
                Dim strSql As String
                strSql = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu] WHERE [ProductMenuGuid] = @ProductMenuGuid"
                Using scComm As New SqlCommand(strSql, scConnection)
                    scComm.CommandTimeout = 60
                    ' The Guid is bound as a parameter, so it is never part of the SQL text, and
                    ' Guid.Empty is searched for like any other value.
                    scComm.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)
                    Using sdaAdapter As New SqlDataAdapter(scComm)
                        Dim ds As clsDsPosProductMenu = New clsDsPosProductMenu()
                        sdaAdapter.Fill(ds, "PosProductMenu")
                        Return ds
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                objPerfTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataSet: Error retrieving data from table ""PosProductMenu"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Keyed lookup with an ORDER BY added. The sort only matters if more than one row can share
    ''' the Guid. An empty strOrderBy becomes "(SELECT NULL)".
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection _
               , ByVal guidProductMenuGuid As Guid) As clsDsPosProductMenu
        Using objPerfTrace As New TraceObject()
            Try
                Dim strSql As String
                strSql = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu] WHERE [ProductMenuGuid] = @ProductMenuGuid ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scComm As New SqlCommand(strSql, scConnection)
                    scComm.CommandTimeout = 60
                    scComm.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)
                    Using sdaAdapter As New SqlDataAdapter(scComm)
                        Dim ds As clsDsPosProductMenu = New clsDsPosProductMenu()
                        ' The result shape is the same as the unsorted keyed GetDataSet, so
                        ' callers can use either one interchangeably.
                        sdaAdapter.Fill(ds, "PosProductMenu")
                        Return ds
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                objPerfTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.GetDataSet: Error retrieving data from table ""PosProductMenu"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Uses the same SQL, parameter and fill steps as the keyed GetDataSet. It still returns a
    ''' DataSet rather than a single row, so callers must check the row count of the PosProductMenu
    ''' table themselves.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection _
               , ByVal guidProductMenuGuid As Guid) As clsDsPosProductMenu
        Using objPerfTrace As New TraceObject()
            Try
                Dim strSql As String
                strSql = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu] WHERE [ProductMenuGuid] = @ProductMenuGuid"
                Using scComm As New SqlCommand(strSql, scConnection)
                    scComm.CommandTimeout = 60
                    scComm.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)
                    Using sdaAdapter As New SqlDataAdapter(scComm)
                        Dim ds As clsDsPosProductMenu = New clsDsPosProductMenu()
                        sdaAdapter.Fill(ds, "PosProductMenu")
                        Return ds
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                objPerfTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                ' Only the method name in the message differs from the GetDataSet version, which
                ' lets a log reader tell which entry point failed.
                Throw New ApplicationException("clsDbPosProductMenu.GetRecord: Error retrieving data from table ""PosProductMenu"": " + ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds the same AND-joined equality filter as the parameter overload of GetDataSet, with the
    ''' same '@' precondition. Passing no parameters returns the whole table, even though the method
    ''' is named for a single record.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection _
               , ByVal ParamArray aspParams() As SqlParameter) As clsDsPosProductMenu
        Using objPerfTrace As New TraceObject()
            Try
                Dim strSql As String
                Dim lWhereClauses As New List(Of String)
                Dim spParam As SqlParameter
                strSql = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    ' As above, "@ProductMenuProductCode" becomes "[ProductMenuProductCode] =
                    ' @ProductMenuProductCode". Each parameter name doubles as a column name, so a
                    ' misspelled name fails on the server, inside Fill.
                    lWhereClauses.Add("[" + spParam.ParameterName.Trim("@") + "] = " + spParam.ParameterName)
                Next
                If lWhereClauses.Count > 0 Then
                    strSql += " WHERE " + Join(lWhereClauses.ToArray, " AND ")
                End If
                Using scComm As New SqlCommand(strSql, scConnection)
                    scComm.CommandTimeout = 60
                    ' As in the other overloads, these are the caller's own parameter objects, so
                    ' they end up attached to this command.
                    scComm.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scComm)
                        Dim ds As clsDsPosProductMenu = New clsDsPosProductMenu()
                        sdaAdapter.Fill(ds, "PosProductMenu")
                        Return ds
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                objPerfTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                ' The wrapper message keeps the GetRecord prefix, and the SqlException or
                ' precondition error stays available through InnerException.
                Throw New ApplicationException("clsDbPosProductMenu.GetRecord: Error retrieving data from table ""PosProductMenu"": " + ex.Message, ex)
            End Try
        End Using
    End Function


#End Region
End Class
