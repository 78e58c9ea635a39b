Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosProductMenu
#Region " Methods "
    '**
    '** FillLikeSort
    '**
    '** Public static method to retrieve and fill zero or
    '** more entries.
    '**
    '** Parameters:
    '**   dataset defining the PosProductMenu table
    '**   Order of retrieval
    '**   SQL Connection object.
    '**   Array of parameters for selecting rows
    '**
    '** Return value:
    '**   <none>
    '**
    ''' <summary>
    ''' Sorted fill of the PosProductMenu table, using LIKE for string parameters.
    ''' </summary>
    ''' <param name="dsDataSet">System.Data.DataSet</param>
    ''' <param name="strOrderBy">System.String</param>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection</param>
    ''' <param name="aspParams">System.Data.SqlClient.SqlParameter</param>
    ''' <remarks>
    ''' Public static method to retrieve and fill zero or
    ''' more entries in the PosProductMenu table whose columns match the
    ''' passed parameters; string parameters are compared with LIKE.
    ''' 
    ''' Parameters:
    '''   dataset defining the PosProductMenu table
    '''   Order of retrieval
    '''   SQL Connection object
    '''   Array of parameters for selecting rows
    ''' 
    ''' Return value:
    '''   <none>
    ''' </remarks>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' The TraceObject is held in a Using, so it is disposed on every exit, including the
        ' rethrows below.
        Using traceObject As New modPerformance.TraceObject
            Try
                ' Create select command.
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim alstClauses As New List(Of String)
                strSql = "SELECT [ProductMenuGuid], " _
                        & "[ProductMenuParentGuid], " _
                        & "[ProductMenuPage], " _
                        & "[ProductMenuXPos], " _
                        & "[ProductMenuYPos], " _
                        & "[ProductMenuWidth], " _
                        & "[ProductMenuHeight], " _
                        & "[ProductMenuText], " _
                        & "[ProductMenuImage], " _
                        & "[ProductMenuProductCode], " _
                        & "[ProductMenuFont], " _
                        & "[ProductMenuFontSize], " _
                        & "[ProductMenuFontStyle], " _
                        & "[ProductMenuFontAlignment], " _
                        & "[ProductMenuFontColor], " _
                        & "[ProductMenuFontOutlineColor], " _
                        & "[ProductMenuOutlineSize], " _
                        & "[ProductMenuBackgroundColor] " _
                        & "FROM [PosProductMenu]"
                For Each spParam In aspParams
                    ' The parameter name doubles as the column name, so it must be "@" plus a
                    ' column of PosProductMenu. "@ProductMenuPage" becomes "[ProductMenuPage] =
                    ' @ProductMenuPage". This exception is raised inside the Try, so callers
                    ' receive it wrapped in the retrieval error below.
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        ' A String value is matched with LIKE, so the caller supplies any
                        ' wildcards. "Cof%" passed as @ProductMenuText gives "[ProductMenuText]
                        ' LIKE @ProductMenuText" and matches "Coffee". A value without % or _
                        ' matches only the whole text.
                        alstClauses.Add("[" + spParam.ParameterName.Trim(CType("@", Char())) + "] LIKE " + spParam.ParameterName)
                    Else
                        ' Every value that is not a String is compared with "=". This includes
                        ' Nothing and DBNull.Value, and under SQL null rules an equality with NULL
                        ' matches no row.
                        alstClauses.Add("[" + spParam.ParameterName.Trim(CType("@", Char())) + "] = " + spParam.ParameterName)
                    End If
                Next
                If (alstClauses.Count > 0) Then
                    ' Clauses are joined with AND. Two parameters give "WHERE
                    ' [ProductMenuParentGuid] = @ProductMenuParentGuid AND [ProductMenuPage] =
                    ' @ProductMenuPage". With no parameters there is no WHERE, and every row is
                    ' filled.
                    strSql = strSql + " WHERE " + Join(alstClauses.ToArray(), " AND ")
                End If
                ' strOrderBy is inserted as SQL text, not as a parameter, so it must be a valid
                ' ORDER BY list such as "[ProductMenuPage], [ProductMenuYPos]".
                strSql = strSql + " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using saCommand As New SqlCommand(strSql, scConnection)
                    ' Sixty seconds, twice the ADO.NET default of thirty.
                    saCommand.CommandTimeout = 60

                    ' The parameter objects named in the clauses are bound here, so each name in
                    ' the SQL has exactly one value. ADO.NET lets a SqlParameter belong to one
                    ' collection at a time, so passing the same objects to another call may throw.
                    saCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(saCommand)
                        ' Fill appends to the PosProductMenu table of the dataset, creating the
                        ' table from the result if it is absent. If the table has a primary key,
                        ' rows whose key is already present are refreshed rather than duplicated.
                        ' Callers wanting only this result must clear the table first. With no
                        ' transaction set, the adapter opens a closed connection and closes it
                        ' afterwards, and it leaves an open one open.
                        sdaAdapter.Fill(dsDataSet, "PosProductMenu")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                traceObject.Exception(ex)
                ' ThreadAbortException is rethrown unwrapped so the abort keeps its type. The
                ' runtime would raise it again at the end of this handler in any case.
                Throw

            Catch ex As Exception
                traceObject.Exception(ex)
                ' All other failures are wrapped here with the original as InnerException. This
                ' includes the parameter-name check above. The message names Fill for every fill
                ' variant.
                Throw New ApplicationException("clsDbPosProductMenu.Fill: Error retrieving data from table ""PosProductMenu"": " _
                        + ex.Message, ex)
            End Try
        End Using
    End Sub ' FillLikeSort

    '**
    '** Fill
    '**
    '** Public static method to retrieve and fill a single entry.
    '**
    '** Parameters:
    '**   dataset defining the PosProductMenu table
    '**   SQL Connection object
    '**   Key field(s)
    '**
    '** Return value:
    '**   <none>
    '**
    ''' <summary>
    ''' Fill table.
    ''' </summary>
    ''' <param name="dsDataSet">System.Data.DataSet</param>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection</param>
    ''' <param name="guidProductMenuGuid">System.Guid</param>
    ''' <remarks>
    ''' Public static method to retrieve and fill a single entry in the 
    ''' PosProductMenu table that corresponds with the specified key value.
    ''' 
    ''' Parameters:
    '''   dataset defining the PosProductMenu table
    '''   SQL Connection object
    '''   Key value
    '''   
    ''' Return value:
    '''   <none>
    ''' </remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, _
                                    ByVal guidProductMenuGuid As Guid)
        ' Adds only the rows whose key equals guidProductMenuGuid. An unknown key adds nothing and
        ' raises no error.
        Using traceObject As New modPerformance.TraceObject
            Try
                ' Create select command.
                Dim sSql As String
                sSql = "SELECT [ProductMenuGuid], " _
                        & "[ProductMenuParentGuid], " _
                        & "[ProductMenuPage], " _
                        & "[ProductMenuXPos], " _
                        & "[ProductMenuYPos], " _
                        & "[ProductMenuWidth], " _
                        & "[ProductMenuHeight], " _
                        & "[ProductMenuText], " _
                        & "[ProductMenuImage], " _
                        & "[ProductMenuProductCode], " _
                        & "[ProductMenuFont], " _
                        & "[ProductMenuFontSize], " _
                        & "[ProductMenuFontStyle], " _
                        & "[ProductMenuFontAlignment], " _
                        & "[ProductMenuFontColor], " _
                        & "[ProductMenuFontOutlineColor], " _
                        & "[ProductMenuOutlineSize], " _
                        & "[ProductMenuBackgroundColor] " _
                        & "FROM [PosProductMenu] " _
                        & "WHERE [ProductMenuGuid] = @ProductMenuGuid"
                Using saCommand As New SqlCommand(sSql, scConnection)
                    saCommand.CommandTimeout = 60

                    ' AddWithValue infers SqlDbType.UniqueIdentifier from the Guid value.
                    saCommand.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)

                    Using sdaAdapter As New SqlDataAdapter(saCommand)
                        ' Retrieve data from database.
                        sdaAdapter.Fill(dsDataSet, "PosProductMenu")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw

            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.Fill: Error retrieving data from table ""PosProductMenu"": " _
                        + ex.Message, ex)
            End Try
        End Using
    End Sub ' Fill

    ''' <summary>
    ''' Sorted FillSort().
    ''' </summary>
    ''' <param name="dsDataSet">System.Data.DataSet</param>
    ''' <param name="strOrderBy">System.String</param>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection</param>
    ''' <param name="guidProductMenuGuid">System.Guid</param>
    ''' <remarks>
    ''' Public static method to retrieve and fill a single entry in the 
    ''' PosProductMenu table that corresponds with the specified key value.
    ''' 
    ''' Parameters:
    '''   dataset defining the PosProductMenu table
    '''   Order of retrieval
    '''   SQL Connection object
    '''   Key value
    '''   
    ''' Return value:
    '''   <none>
    ''' </remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
                                    ByVal guidProductMenuGuid As Guid)
        ' Same key lookup as Fill, with strOrderBy appended as raw SQL text after the key filter.
        Using traceObject As New modPerformance.TraceObject
            Try
                ' Create select command.
                Dim sSql As String
                sSql = "SELECT [ProductMenuGuid], " _
                        & "[ProductMenuParentGuid], " _
                        & "[ProductMenuPage], " _
                        & "[ProductMenuXPos], " _
                        & "[ProductMenuYPos], " _
                        & "[ProductMenuWidth], " _
                        & "[ProductMenuHeight], " _
                        & "[ProductMenuText], " _
                        & "[ProductMenuImage], " _
                        & "[ProductMenuProductCode], " _
                        & "[ProductMenuFont], " _
                        & "[ProductMenuFontSize], " _
                        & "[ProductMenuFontStyle], " _
                        & "[ProductMenuFontAlignment], " _
                        & "[ProductMenuFontColor], " _
                        & "[ProductMenuFontOutlineColor], " _
                        & "[ProductMenuOutlineSize], " _
                        & "[ProductMenuBackgroundColor] " _
                        & "FROM [PosProductMenu] " _
                        & "WHERE [ProductMenuGuid] = @ProductMenuGuid ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using saCommand As New SqlCommand(sSql, scConnection)
                    saCommand.CommandTimeout = 60

                    saCommand.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)

                    Using sdaAdapter As New SqlDataAdapter(saCommand)
                        ' Retrieve data from database.
                        sdaAdapter.Fill(dsDataSet, "PosProductMenu")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw

            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.Fill: Error retrieving data from table ""PosProductMenu"": " _
                        + ex.Message, ex)
            End Try
        End Using
    End Sub ' FillSort

    '**
    '** Fill
    '**
    '** Public static method to retrieve and fill zero or
    '** more entries.
    '**
    '** Parameters:
    '**   dataset defining the PosProductMenu table
    '**   SQL Connection object.
    '**   SQL Transaction object.
    '**
    '** Return value:
    '**   <none>
    '**
    ''' <summary>
    ''' Fill table with all entries.
    ''' </summary>
    ''' <param name="dsDataSet">System.Data.DataSet</param>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection</param>
    ''' <param name="stTransaction">System.Data.SqlClient.SqlTransaction</param>
    ''' <remarks>
    ''' Public static method to retrieve and fill zero or
    ''' more entries in the PosProductMenu table.
    ''' 
    ''' Parameters:
    '''   dataset defining the PosProductMenu table
    '''   SQL Connection object
    '''   SQL Transaction object
    ''' 
    ''' Return value:
    '''   <none>
    ''' </remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' Fills every row of PosProductMenu with no filter, inside stTransaction.
        Using traceObject As New modPerformance.TraceObject
            Try
                ' Create select command.
                Dim sSql As String
                sSql = "SELECT [ProductMenuGuid], " _
                        & "[ProductMenuParentGuid], " _
                        & "[ProductMenuPage], " _
                        & "[ProductMenuXPos], " _
                        & "[ProductMenuYPos], " _
                        & "[ProductMenuWidth], " _
                        & "[ProductMenuHeight], " _
                        & "[ProductMenuText], " _
                        & "[ProductMenuImage], " _
                        & "[ProductMenuProductCode], " _
                        & "[ProductMenuFont], " _
                        & "[ProductMenuFontSize], " _
                        & "[ProductMenuFontStyle], " _
                        & "[ProductMenuFontAlignment], " _
                        & "[ProductMenuFontColor], " _
                        & "[ProductMenuFontOutlineColor], " _
                        & "[ProductMenuOutlineSize], " _
                        & "[ProductMenuBackgroundColor] " _
                        & "FROM [PosProductMenu]"
                ' The command is enlisted in stTransaction, so the connection must already be open
                ' and the transaction must belong to it. ADO.NET refuses a command without the
                ' transaction while the connection has a pending local transaction.
                Using saCommand As New SqlCommand(sSql, scConnection, stTransaction)
                    saCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(saCommand)
                        ' Retrieve data from database.
                        sdaAdapter.Fill(dsDataSet, "PosProductMenu")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw

            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.Fill: Error retrieving data from table ""PosProductMenu"": " _
                        + ex.Message, ex)
            End Try
        End Using
    End Sub ' Fill

    ''' <summary>
    ''' Sorted FillSort().
    ''' </summary>
    ''' <param name="dsDataSet">System.Data.DataSet</param>
    ''' <param name="strOrderBy">System.String</param>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection</param>
    ''' <param name="stTransaction">System.Data.SqlClient.SqlTransaction</param>
    ''' <remarks>
    ''' Public static method to retrieve and fill zero or
    ''' more entries in the PosProductMenu table.
    ''' 
    ''' Parameters:
    '''   dataset defining the PosProductMenu table
    '''   Order of retrieval
    '''   SQL Connection object
    '''   SQL Transaction object
    ''' 
    ''' Return value:
    '''   <none>
    ''' </remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' All rows, sorted by the raw strOrderBy text, inside stTransaction.
        Using traceObject As New modPerformance.TraceObject
            Try
                ' Create select command.
                Dim sSql As String
                sSql = "SELECT [ProductMenuGuid], " _
                        & "[ProductMenuParentGuid], " _
                        & "[ProductMenuPage], " _
                        & "[ProductMenuXPos], " _
                        & "[ProductMenuYPos], " _
                        & "[ProductMenuWidth], " _
                        & "[ProductMenuHeight], " _
                        & "[ProductMenuText], " _
                        & "[ProductMenuImage], " _
                        & "[ProductMenuProductCode], " _
                        & "[ProductMenuFont], " _
                        & "[ProductMenuFontSize], " _
                        & "[ProductMenuFontStyle], " _
                        & "[ProductMenuFontAlignment], " _
                        & "[ProductMenuFontColor], " _
                        & "[ProductMenuFontOutlineColor], " _
                        & "[ProductMenuOutlineSize], " _
                        & "[ProductMenuBackgroundColor] " _
                        & "FROM [PosProductMenu] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' Enlisted in stTransaction, which must belong to this open connection.
                Using saCommand As New SqlCommand(sSql, scConnection, stTransaction)
                    saCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(saCommand)
                        ' Retrieve data from database.
                        sdaAdapter.Fill(dsDataSet, "PosProductMenu")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw

            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.Fill: Error retrieving data from table ""PosProductMenu"": " _
                        + ex.Message, ex)
            End Try
        End Using
    End Sub ' FillSort

    '**
    '** Fill
    '**
    '** Public static method to retrieve and fill zero or
    '** more entries.
    '**
    '** Parameters:
    '**   dataset defining the PosProductMenu table
    '**   SQL Connection object
    '**   SQL Transaction object
    '**   Array of parameters for selecting rows
    '**
    '** Return value:
    '**   <none>
    '**
    ''' <summary>
    ''' Fill table with the entries matching the parameters.
    ''' </summary>
    ''' <param name="dsDataSet">System.Data.DataSet</param>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection</param>
    ''' <param name="stTransaction">System.Data.SqlClient.SqlTransaction</param>
    ''' <param name="aspParams">System.Data.SqlClient.SqlParameter</param>
    ''' <remarks>
    ''' Public static method to retrieve and fill zero or
    ''' more entries in the PosProductMenu table based on the specified values.
    ''' 
    ''' Parameters:
    '''   dataset defining the PosProductMenu table
    '''   SQL Connection object
    '''   SQL Transaction object
    '''   Array of parameters for selecting rows
    ''' 
    ''' Return value:
    '''   <none>
    ''' </remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, _
                                    ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        ' Unlike FillLike, this compares every parameter with "=", strings included, so % and _ in
        ' a value are matched literally.
        Using traceObject As New modPerformance.TraceObject
            Try

                ' Create select command.
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim alstClauses As New List(Of String)
                strSql = "SELECT [ProductMenuGuid], " _
                        & "[ProductMenuParentGuid], " _
                        & "[ProductMenuPage], " _
                        & "[ProductMenuXPos], " _
                        & "[ProductMenuYPos], " _
                        & "[ProductMenuWidth], " _
                        & "[ProductMenuHeight], " _
                        & "[ProductMenuText], " _
                        & "[ProductMenuImage], " _
                        & "[ProductMenuProductCode], " _
                        & "[ProductMenuFont], " _
                        & "[ProductMenuFontSize], " _
                        & "[ProductMenuFontStyle], " _
                        & "[ProductMenuFontAlignment], " _
                        & "[ProductMenuFontColor], " _
                        & "[ProductMenuFontOutlineColor], " _
                        & "[ProductMenuOutlineSize], " _
                        & "[ProductMenuBackgroundColor] " _
                        & "FROM [PosProductMenu]"
                For Each spParam In aspParams
                    ' Each name must be "@" plus a column of PosProductMenu, because the name
                    ' without "@" is used as the column in the clause.
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    alstClauses.Add("[" + spParam.ParameterName.Trim(CType("@", Char())) + "] = " + spParam.ParameterName)
                Next
                If (alstClauses.Count > 0) Then
                    ' Clauses are joined with AND. With no parameters, every row is filled.
                    strSql = strSql + " WHERE " + Join(alstClauses.ToArray(), " AND ")
                End If

                ' Enlisted in stTransaction, so the reads see that transaction's uncommitted
                ' changes.
                Using saCommand As New SqlCommand(strSql, scConnection, stTransaction)

                    saCommand.CommandTimeout = 60
                    saCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(saCommand)

                        ' Retrieve data from database.
                        sdaAdapter.Fill(dsDataSet, "PosProductMenu")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw

            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.Fill: Error retrieving data from table ""PosProductMenu"": " _
                        + ex.Message, ex)
            End Try
        End Using
    End Sub ' Fill

    ''' <summary>
    ''' Sorted FillSort().
    ''' </summary>
    ''' <param name="dsDataSet">System.Data.DataSet</param>
    ''' <param name="strOrderBy">System.String</param>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection</param>
    ''' <param name="stTransaction">System.Data.SqlClient.SqlTransaction</param>
    ''' <param name="aspParams">System.Data.SqlClient.SqlParameter</param>
    ''' <remarks>
    ''' Public static method to retrieve and fill zero or
    ''' more entries in the PosProductMenu table.
    ''' 
    ''' Parameters:
    '''   dataset defining the PosProductMenu table
    '''   Order of retrieval
    '''   SQL Connection object
    '''   SQL Transaction object
    '''   Array of parameters for selecting rows
    ''' 
    ''' Return value:
    '''   <none>
    ''' </remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
                                    ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        ' Equality filter as in Fill, with strOrderBy appended as raw SQL text after any WHERE
        ' clause.
        Using traceObject As New modPerformance.TraceObject
            Try

                ' Create select command.
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim alstClauses As New List(Of String)
                strSql = "SELECT [ProductMenuGuid], " _
                        & "[ProductMenuParentGuid], " _
                        & "[ProductMenuPage], " _
                        & "[ProductMenuXPos], " _
                        & "[ProductMenuYPos], " _
                        & "[ProductMenuWidth], " _
                        & "[ProductMenuHeight], " _
                        & "[ProductMenuText], " _
                        & "[ProductMenuImage], " _
                        & "[ProductMenuProductCode], " _
                        & "[ProductMenuFont], " _
                        & "[ProductMenuFontSize], " _
                        & "[ProductMenuFontStyle], " _
                        & "[ProductMenuFontAlignment], " _
                        & "[ProductMenuFontColor], " _
                        & "[ProductMenuFontOutlineColor], " _
                        & "[ProductMenuOutlineSize], " _
                        & "[ProductMenuBackgroundColor] " _
                        & "FROM [PosProductMenu]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Strings are compared with "=" here too; only the Like variants switch to
                    ' LIKE.
                    alstClauses.Add("[" + spParam.ParameterName.Trim(CType("@", Char())) + "] = " + spParam.ParameterName)
                Next
                If (alstClauses.Count > 0) Then
                    strSql = strSql + " WHERE " + Join(alstClauses.ToArray(), " AND ")
                End If
                ' strOrderBy must be a valid column list.
                strSql = strSql + " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using saCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    saCommand.CommandTimeout = 60

                    saCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(saCommand)
                        sdaAdapter.Fill(dsDataSet, "PosProductMenu")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw

            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.Fill: Error retrieving data from table ""PosProductMenu"": " _
                        + ex.Message, ex)
            End Try
        End Using
    End Sub ' FillSort

    ''' <summary>
    ''' This routine retrieves and fills zero or more entries in the PosProductMenu table that
    ''' match the specified values; string values are compared with LIKE.
    ''' </summary>
    ''' <param name="dsDataSet">System.Data.DataSet</param>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection</param>
    ''' <param name="stTransaction">System.Data.SqlClient.SqlTransaction</param>
    ''' <param name="aspParams">System.Data.SqlClient.SqlParameter</param>
    ''' <remarks>
    ''' Parameters:
    '''   dataset defining the PosProductMenu table
    '''   SQL Connection object
    '''   SQL Transaction object
    '''   Array of parameters for selecting rows
    ''' 
    ''' Return value:
    '''   <none>
    ''' </remarks>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, _
                                    ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        ' Same clause rules as FillLikeSort, without ordering, and enlisted in stTransaction.
        Using traceObject As New modPerformance.TraceObject
            Try
                ' Create select command.
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim alstClauses As New List(Of String)
                strSql = "SELECT [ProductMenuGuid], " _
                        & "[ProductMenuParentGuid], " _
                        & "[ProductMenuPage], " _
                        & "[ProductMenuXPos], " _
                        & "[ProductMenuYPos], " _
                        & "[ProductMenuWidth], " _
                        & "[ProductMenuHeight], " _
                        & "[ProductMenuText], " _
                        & "[ProductMenuImage], " _
                        & "[ProductMenuProductCode], " _
                        & "[ProductMenuFont], " _
                        & "[ProductMenuFontSize], " _
                        & "[ProductMenuFontStyle], " _
                        & "[ProductMenuFontAlignment], " _
                        & "[ProductMenuFontColor], " _
                        & "[ProductMenuFontOutlineColor], " _
                        & "[ProductMenuOutlineSize], " _
                        & "[ProductMenuBackgroundColor] " _
                        & "FROM [PosProductMenu]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' String values select LIKE, so the caller's % and _ act as wildcards; other
                    ' values use "=".
                    If TypeOf spParam.Value Is String Then
                        alstClauses.Add("[" + spParam.ParameterName.Trim(CType("@", Char())) + "] LIKE " + spParam.ParameterName)
                    Else
                        alstClauses.Add("[" + spParam.ParameterName.Trim(CType("@", Char())) + "] = " + spParam.ParameterName)
                    End If
                Next
                ' Clauses are joined with AND. With no parameters, every row is filled.
                If (alstClauses.Count > 0) Then
                    strSql = strSql + " WHERE " + Join(alstClauses.ToArray(), " AND ")
                End If

                Using saCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    saCommand.CommandTimeout = 60

                    saCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(saCommand)
                        sdaAdapter.Fill(dsDataSet, "PosProductMenu")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw

            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.Fill: Error retrieving data from table ""PosProductMenu"": " _
                        + ex.Message, ex)
            End Try
        End Using
    End Sub ' FillLike

    ''' <summary>
    ''' This routine retrieves and fills zero or more entries in the PosProductMenu table that
    ''' match the specified values, in the specified order; string values are compared with LIKE.
    ''' </summary>
    ''' <param name="dsDataSet">System.Data.DataSet</param>
    ''' <param name="strOrderBy">System.String</param>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection</param>
    ''' <param name="stTransaction">System.Data.SqlClient.SqlTransaction</param>
    ''' <param name="aspParams">System.Data.SqlClient.SqlParameter</param>
    ''' <remarks>
    ''' Parameters:
    '''   dataset defining the PosProductMenu table
    '''   Order of retrieval
    '''   SQL Connection object
    '''   SQL Transaction object
    '''   Array of parameters for selecting rows
    ''' 
    ''' Return value:
    '''   <none>
    ''' </remarks>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
                                    ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        ' LIKE for strings, "=" for other values, then the raw strOrderBy, all inside
        ' stTransaction.
        Using traceObject As New modPerformance.TraceObject
            Try
                ' Create select command.
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim alstClauses As New List(Of String)
                strSql = "SELECT [ProductMenuGuid], " _
                        & "[ProductMenuParentGuid], " _
                        & "[ProductMenuPage], " _
                        & "[ProductMenuXPos], " _
                        & "[ProductMenuYPos], " _
                        & "[ProductMenuWidth], " _
                        & "[ProductMenuHeight], " _
                        & "[ProductMenuText], " _
                        & "[ProductMenuImage], " _
                        & "[ProductMenuProductCode], " _
                        & "[ProductMenuFont], " _
                        & "[ProductMenuFontSize], " _
                        & "[ProductMenuFontStyle], " _
                        & "[ProductMenuFontAlignment], " _
                        & "[ProductMenuFontColor], " _
                        & "[ProductMenuFontOutlineColor], " _
                        & "[ProductMenuOutlineSize], " _
                        & "[ProductMenuBackgroundColor] " _
                        & "FROM [PosProductMenu]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The choice of LIKE depends on the runtime type of Value, not on SqlDbType. A
                    ' string sent as a non-String value is compared with "=".
                    If TypeOf spParam.Value Is String Then
                        alstClauses.Add("[" + spParam.ParameterName.Trim(CType("@", Char())) + "] LIKE " + spParam.ParameterName)
                    Else
                        alstClauses.Add("[" + spParam.ParameterName.Trim(CType("@", Char())) + "] = " + spParam.ParameterName)
                    End If
                Next
                If (alstClauses.Count > 0) Then
                    strSql = strSql + " WHERE " + Join(alstClauses.ToArray(), " AND ")
                End If
                ' Appended after the WHERE clause, because ORDER BY must come last in the
                ' statement.
                strSql = strSql + " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using saCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    saCommand.CommandTimeout = 60

                    saCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(saCommand)
                        sdaAdapter.Fill(dsDataSet, "PosProductMenu")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw

            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.Fill: Error retrieving data from table ""PosProductMenu"": " _
                        + ex.Message, ex)
            End Try
        End Using
    End Sub ' FillLikeSort

    ''' <summary>
    ''' Fill a single entry within a transaction.
    ''' </summary>
    ''' <param name="dsDataSet">System.Data.DataSet</param>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection</param>
    ''' <param name="stTransaction">System.Data.SqlClient.SqlTransaction</param>
    ''' <param name="guidProductMenuGuid">System.Guid</param>
    ''' <remarks>
    ''' Public static method to retrieve and fill a single entry in the 
    ''' PosProductMenu table that corresponds with the specified key value.
    ''' 
    ''' Parameters:
    '''   dataset defining the PosProductMenu table
    '''   SQL Connection object
    '''   SQL Transaction object
    '''   Key value
    ''' 
    ''' Return value:
    '''   <none>
    ''' </remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, _
                                 ByVal stTransaction As SqlTransaction, ByVal guidProductMenuGuid As Guid)
        ' Key lookup inside stTransaction, so a row inserted earlier in the same transaction is
        ' found.
        Using traceObject As New modPerformance.TraceObject
            Try

                ' Create select command.
                Dim sSql As String = "SELECT [ProductMenuGuid], " _
                        & "[ProductMenuParentGuid], " _
                        & "[ProductMenuPage], " _
                        & "[ProductMenuXPos], " _
                        & "[ProductMenuYPos], " _
                        & "[ProductMenuWidth], " _
                        & "[ProductMenuHeight], " _
                        & "[ProductMenuText], " _
                        & "[ProductMenuImage], " _
                        & "[ProductMenuProductCode], " _
                        & "[ProductMenuFont], " _
                        & "[ProductMenuFontSize], " _
                        & "[ProductMenuFontStyle], " _
                        & "[ProductMenuFontAlignment], " _
                        & "[ProductMenuFontColor], " _
                        & "[ProductMenuFontOutlineColor], " _
                        & "[ProductMenuOutlineSize], " _
                        & "[ProductMenuBackgroundColor] " _
                        & "FROM [PosProductMenu] " _
                        & "WHERE [ProductMenuGuid] = @ProductMenuGuid" _
                        & ""
                ' stTransaction must belong to scConnection, and that connection must already be
                ' open.
                Using saCommand As New SqlCommand(sSql, scConnection, stTransaction)
                    saCommand.CommandTimeout = 60

                    saCommand.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)

                    Using sdaAdapter As New SqlDataAdapter(saCommand)
                        ' Retrieve data from database.
                        sdaAdapter.Fill(dsDataSet, "PosProductMenu")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw

            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.Fill: Error retrieving data from table ""PosProductMenu"": " _
                        + ex.Message, ex)
            End Try
        End Using
    End Sub ' Fill

    '**
    '** Delete
    '**
    '** Public static method to delete the specified 
    '** database entry.
    '**
    '** Parameters:
    '**   Key field(s)
    '**
    '** Return value:
    '**   <none>
    '**
    Friend Shared Sub Delete(ByVal guidProductMenuGuid As Guid)
        ' Opens its own connection from g_strConnectionString. The delete therefore runs outside
        ' any transaction the caller holds and commits on its own.
        Using traceObject As New modPerformance.TraceObject
            Try
                Dim sSql As String = "DELETE FROM [PosProductMenu]" _
                        & " WHERE [ProductMenuGuid] = @ProductMenuGuid"

                ' Create new connection.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Create SQL command.
                    Using saCommand As New SqlCommand(sSql, scConnection)
                        saCommand.CommandTimeout = 60

                        ' An unknown key deletes nothing and raises no error; the affected-row
                        ' count is not returned.
                        saCommand.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)

                        ' Execute SQL command.
                        saCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw

            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.Delete: Error deleting data from table ""PosProductMenu"": " _
                        + ex.Message, ex)
            End Try
        End Using
    End Sub ' Delete

    ''' <summary>
    ''' This routine deletes zero or more entries in the PosProductMenu table that
    ''' match the specified selection criteria.
    ''' </summary>
    ''' <param name="aspParams">System.Data.SqlClient.SqlParameter</param>
    ''' <remarks>
    ''' Parameters:
    '''   Array of parameters for selecting rows
    ''' 
    ''' Return value:
    '''   <none>
    ''' </remarks>
    Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
        ' With no parameters there is no WHERE clause, and every row of PosProductMenu is deleted.
        ' Each parameter is compared with "=", strings included.
        Using traceObject As New modPerformance.TraceObject
            Try
                ' Create delete command.
                Dim strSql As String = "DELETE FROM [PosProductMenu]"
                Dim spParam As SqlParameter
                Dim alstClauses As New List(Of String)

                ' Create new connection.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The connection is opened before the names are checked. A bad name throws
                    ' here, and the Using still closes the connection.
                    scConnection.Open()

                    For Each spParam In aspParams
                        ' Each name must be "@" plus a column of PosProductMenu, because the name
                        ' without "@" becomes the column in the clause.
                        If Not spParam.ParameterName.StartsWith("@") Then _
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        alstClauses.Add("[" + spParam.ParameterName.Trim(CType("@", Char())) + "] = " + spParam.ParameterName)
                    Next
                    If (alstClauses.Count > 0) Then
                        ' Clauses are joined with AND, so a row is deleted only when every given
                        ' column matches.
                        strSql = strSql + " WHERE " + Join(alstClauses.ToArray(), " AND ")
                    End If

                    Using saCommand As New SqlCommand(strSql, scConnection)
                        saCommand.CommandTimeout = 60
                        saCommand.Parameters.AddRange(aspParams)
                        saCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw

            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.Delete: Error deleting data from table ""PosProductMenu"": " _
                        + ex.Message, ex)
            End Try
        End Using
    End Sub ' Delete

    '**
    '** Delete
    '**
    '** Public static method to delete the specified 
    '** database entry.
    '**
    '** Parameters:
    '**   SQL Connection object
    '**   Key field(s)
    '**
    '** Return value:
    '**   <none>
    '**
    ''' <summary>
    ''' Delete a single entry using an open connection.
    ''' </summary>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection</param>
    ''' <param name="guidProductMenuGuid">System.Guid</param>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal guidProductMenuGuid As Guid)
        ' scConnection must already be open, because this overload never opens or closes it. No
        ' transaction is set on the command, so it throws if the connection has a pending local
        ' transaction.
        Using traceObject As New modPerformance.TraceObject
            Try
                Dim sSql As String = "DELETE FROM [PosProductMenu]" _
                    & " WHERE [ProductMenuGuid] = @ProductMenuGuid"

                ' Create SQL command.
                Using saCommand As New SqlCommand(sSql, scConnection)
                    saCommand.CommandTimeout = 60

                    ' An unknown key deletes nothing and raises no error.
                    saCommand.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)

                    ' Execute SQL command.
                    saCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw

            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.Delete: Error deleting data from table ""PosProductMenu"": " _
                        + ex.Message, ex)
            End Try
        End Using
    End Sub ' Delete

    ''' <summary>
    ''' This routine deletes zero or more entries in the PosProductMenu table that
    ''' match the specified selection criteria.
    ''' </summary>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection</param>
    ''' <param name="aspParams">System.Data.SqlClient.SqlParameter</param>
    ''' <remarks>
    ''' Parameters:
    '''   SQL Connection object
    '''   Array of parameters for selecting rows
    ''' 
    ''' Return value:
    '''   <none>
    ''' </remarks>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' Uses the caller's open connection, which is neither opened nor closed here. With no
        ' parameters, every row of PosProductMenu is deleted.
        Using traceObject As New modPerformance.TraceObject
            Try
                ' Create delete command.
                Dim strSql As String = "DELETE FROM [PosProductMenu]"
                Dim spParam As SqlParameter
                Dim alstClauses As New List(Of String)

                For Each spParam In aspParams
                    ' Each name must be "@" plus a column of PosProductMenu. The error is wrapped
                    ' as a delete failure below.
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    alstClauses.Add("[" + spParam.ParameterName.Trim(CType("@", Char())) + "] = " + spParam.ParameterName)
                Next
                If (alstClauses.Count > 0) Then
                    strSql = strSql + " WHERE " + Join(alstClauses.ToArray(), " AND ")
                End If

                Using saCommand As New SqlCommand(strSql, scConnection)
                    saCommand.CommandTimeout = 60
                    ' No transaction is set on the command, so it throws if the connection has a
                    ' pending local transaction.
                    saCommand.Parameters.AddRange(aspParams)
                    saCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw

            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.Delete: Error deleting data from table ""PosProductMenu"": " _
                        + ex.Message, ex)
            End Try
        End Using
    End Sub ' Delete
#End Region
End Class
