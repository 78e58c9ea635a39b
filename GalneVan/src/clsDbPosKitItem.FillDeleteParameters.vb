Option Strict On
Option Explicit On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosKitItem


#Region "Fill, FillSort  & FillLike"

    ''' <summary>
    ''' Fills a table with selected data
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill</param>
    ''' <param name="strOrderBy">Sort string for ORDER BY clause</param>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="stTransaction">SqlTransaction</param>
    ''' <param name="aspParams">Parameters to pass to the command object</param>
    ''' <remarks>This method matches against all criteria (uses AND)</remarks>
    ''' <exception cref="System.ApplicationException">For any error</exception>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
                             ByVal scConnection As SqlConnection, _
                             ByVal stTransaction As SqlTransaction, _
                             ByVal ParamArray aspParams() As SqlParameter)

        ' strOrderBy is appended as SQL text after ORDER BY, so it must be a valid column list.
        Using objPerformanceLog As New modPerformance.TraceObject()

            ' Declare local variables
            Dim strCommandText As String    'SQL command text for command
            Dim prmLoop As SqlParameter     'Parameter loop iterator

            Dim lstrMatchClause As New List(Of String)    'Match clauses for having/where clause

            Try
                ' Build command text
                strCommandText = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], " & _
                                 "[ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], " & _
                                 "[PosKitItemCreated], [PosKitItemModified]" & _
                                 " FROM [PosKitItem]"

                ' Append a where clause to match only for passed parameters
                For Each prmLoop In aspParams
                    ' Check the parameter name conforms
                    If Not prmLoop.ParameterName.StartsWith("@") Then
                        ' The parameter name doubles as the column name: @ProductCode gives
                        ' [ProductCode] = @ProductCode. Parameters must therefore come from the
                        ' Param builders below or follow the same naming. Trim removes '@' from
                        ' both ends of the name.
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & prmLoop.ParameterName)
                    End If

                    ' Add the AND condition to the WHERE clause
                    lstrMatchClause.Add("[" & prmLoop.ParameterName.Trim("@"c) & "] = " & prmLoop.ParameterName)

                Next prmLoop

                ' Apply the where clause (if applicable)
                If lstrMatchClause.Count > 0 Then
                    ' With no parameters no WHERE clause is added and every row in the table is
                    ' read.
                    strCommandText &= " WHERE " & Join(lstrMatchClause.ToArray(), " AND ")
                End If

                ' Add the sort string
                strCommandText &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Create command object and assign parameters
                Using cmdCommand As New SqlCommand(strCommandText, scConnection, stTransaction)
                    ' Allows 60 seconds, twice the 30-second SqlCommand default.
                    cmdCommand.CommandTimeout = 60
                    ' A SqlParameter can belong to only one command's collection at a time. Pass
                    ' freshly built parameters to each call, not ones already given to another
                    ' call.
                    cmdCommand.Parameters.AddRange(aspParams)

                    ' Create data adapter object and fill passed data table
                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        ' Rows go into the "PosKitItem" table of the data set, which is created if
                        ' absent. Fill opens a closed connection and closes it again afterwards,
                        ' and leaves an already open connection open. A non-null transaction must
                        ' belong to scConnection.
                        adpAdapter.Fill(dsDataSet, "PosKitItem")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ' Rethrown unchanged so the abort keeps its own type instead of being wrapped in
                ' an ApplicationException.
                objPerformanceLog.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformanceLog.Exception(ex)
                ' Every other failure, including a bad parameter name, is wrapped in an
                ' ApplicationException with the original as the inner exception.
                Throw New System.ApplicationException("clsDbPosKitItem.Fill: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Fills a table with selected data
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill</param>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="stTransaction">SqlTransaction</param>
    ''' <param name="aspParams">Parameters to pass to the command object</param>
    ''' <remarks>This method matches against all criteria (uses AND)</remarks>
    ''' <exception cref="System.ApplicationException">For any error</exception>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, _
                             ByVal scConnection As SqlConnection, _
                             ByVal stTransaction As SqlTransaction, _
                             ByVal ParamArray aspParams() As SqlParameter)

        ' Strings are compared with LIKE and all other types with equality, so any wildcards must
        ' be in the value itself. LikeParamProductCode and LikeParamProductGrade supply them.
        ' There is no ORDER BY, so row order is whatever the server returns.
        Using objPerformanceLog As New modPerformance.TraceObject()

            ' Declare local variables
            Dim strCommandText As String        'SQL command text for command
            Dim prmLoop As SqlParameter         'Parameter loop iterator

            Dim lstrWhereClause As New List(Of String)      'Match clauses for where clause

            Try
                ' Build command text
                strCommandText = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], " & _
                                 "[ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], " & _
                                 "[PosKitItemCreated], [PosKitItemModified]" & _
                                 " FROM [PosKitItem]"

                ' Append a where clause to match only for passed parameters
                For Each prmLoop In aspParams
                    ' Check the parameter name conforms
                    If Not prmLoop.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & prmLoop.ParameterName)
                    End If

                    ' Append where condition to the where clause
                    If TypeOf prmLoop.Value Is String Then
                        ' Use LIKE comparison for strings
                        lstrWhereClause.Add("[" & prmLoop.ParameterName.Trim("@"c) & "] LIKE " & prmLoop.ParameterName)
                    Else
                        ' Use equality for other types
                        lstrWhereClause.Add("[" & prmLoop.ParameterName.Trim("@"c) & "] = " & prmLoop.ParameterName)
                    End If
                Next prmLoop

                ' Apply the where clause if applicable
                If lstrWhereClause.Count > 0 Then
                    strCommandText &= " WHERE " & Join(lstrWhereClause.ToArray(), " AND ")
                End If

                ' Create command object and assign parameters
                Using cmdCommand As New SqlCommand(strCommandText, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)

                    ' Create data adapter object and fill passed data table
                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        adpAdapter.Fill(dsDataSet, "PosKitItem")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerformanceLog.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformanceLog.Exception(ex)
                Throw New System.ApplicationException("clsDbPosKitItem.Fill: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try
        End Using

    End Sub


    ''' <summary>
    ''' Fills a table with selected data
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill</param>
    ''' <param name="strOrderBy">Sort string for ORDER BY clause</param>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="stTransaction">SqlTransaction</param>
    ''' <param name="aspParams">Parameters to pass to the command object</param>
    ''' <remarks>This method matches against LIKE criteria (uses AND)</remarks>
    ''' <exception cref="System.ApplicationException">For any error</exception>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
                             ByVal scConnection As SqlConnection, _
                             ByVal stTransaction As SqlTransaction, _
                             ByVal ParamArray aspParams() As SqlParameter)

        ' Same matching rules as FillLike, with strOrderBy appended as raw ORDER BY text.
        Using objPerformanceLog As New modPerformance.TraceObject()

            ' Declare local variables
            Dim strCommandText As String        'SQL command text for command
            Dim prmLoop As SqlParameter         'Parameter loop iterator

            Dim lstrWhereClause As New List(Of String)      'Match clauses for where clause

            Try
                ' Build command text
                strCommandText = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], " & _
                                 "[ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], " & _
                                 "[PosKitItemCreated], [PosKitItemModified]" & _
                                 " FROM [PosKitItem]"

                ' Append a where clause to match only for passed parameters
                For Each prmLoop In aspParams
                    ' Check the parameter name conforms
                    If Not prmLoop.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & prmLoop.ParameterName)
                    End If

                    ' Append where condition to the where clause
                    If TypeOf prmLoop.Value Is String Then
                        ' Use LIKE comparison for strings
                        lstrWhereClause.Add("[" & prmLoop.ParameterName.Trim("@"c) & "] LIKE " & prmLoop.ParameterName)
                    Else
                        ' Use equality for other types
                        lstrWhereClause.Add("[" & prmLoop.ParameterName.Trim("@"c) & "] = " & prmLoop.ParameterName)
                    End If
                Next prmLoop

                ' Apply the where clause if applicable
                If lstrWhereClause.Count > 0 Then
                    strCommandText &= " WHERE " & Join(lstrWhereClause.ToArray(), " AND ")
                End If

                ' Add the sort string
                strCommandText &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Create command object and assign parameters
                Using cmdCommand As New SqlCommand(strCommandText, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)

                    ' Create data adapter object and fill passed data table
                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        adpAdapter.Fill(dsDataSet, "PosKitItem")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerformanceLog.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformanceLog.Exception(ex)
                Throw New System.ApplicationException("clsDbPosKitItem.Fill: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Fills a table with selected data
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill</param>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="stTransaction">SqlTransaction</param>
    ''' <param name="guidPosKitItemID">Value of key parameter</param>
    ''' <exception cref="System.ApplicationException">For any error</exception>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
                                  ByVal scConnection As SqlConnection, _
                                  ByVal stTransaction As SqlTransaction, _
                                  ByVal guidPosKitItemID As Guid)

        ' Reads at most the single row whose key equals guidPosKitItemID.
        Using objPerformanceLog As New modPerformance.TraceObject()

            ' Declare local variables
            Dim strCommandText As String    'SQL command text for command

            Try
                strCommandText = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], " & _
                                 "[ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], " & _
                                 "[PosKitItemCreated], [PosKitItemModified]" & _
                                 " FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID"

                ' Create command object and assign parameters
                Using cmdCommand As New SqlCommand(strCommandText, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    ' AddWithValue infers UniqueIdentifier from the Guid value.
                    cmdCommand.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)

                    ' Create data adapter object and fill passed data table
                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        adpAdapter.Fill(dsDataSet, "PosKitItem")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerformanceLog.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformanceLog.Exception(ex)
                Throw New System.ApplicationException("clsDbPosKitItem.Fill: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Delete"

    ''' <summary>
    ''' Opens its own connection, so the delete is not part of any caller transaction. A key that
    ''' matches no row is not an error, because the affected row count is discarded.
    ''' </summary>
    Friend Shared Sub Delete(ByVal guidPosKitItemID As Guid)

        Using objPerformanceLog As New modPerformance.TraceObject()

            ' Declare local variables
            Dim strCommandText As String    'SQL command text for command

            Try
                ' Build command text and open connection to db
                strCommandText = "DELETE FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The Using block disposes the connection even when the delete throws.
                    scConnection.Open()

                    ' Create command object and assign parameters
                    Using cmdCommand As New SqlCommand(strCommandText, scConnection)
                        cmdCommand.CommandTimeout = 60
                        cmdCommand.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)

                        ' Execute command
                        cmdCommand.ExecuteNonQuery()
                    End Using

                    ' Close connection to db
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerformanceLog.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformanceLog.Exception(ex)
                Throw New System.ApplicationException("clsDbPosKitItem.Delete: Error deleting data from table ""PosKitItem"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Opens its own connection from g_strConnectionString, so the delete runs outside any
    ''' transaction the caller holds. With no parameters no WHERE clause is added and every row in
    ''' PosKitItem is deleted.
    ''' </summary>
    Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)

        Using objPerformanceLog As New modPerformance.TraceObject()

            ' Declare local variables
            Dim strCommandText As String    'SQL command text for command
            Dim prmLoop As SqlParameter     'Parameter loop iterator

            Dim lstrWhereClause As New List(Of String)    'Match clauses for where clause

            Try
                ' Build command text 
                strCommandText = "DELETE FROM [PosKitItem]"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The connection is opened before the criteria are checked, so a bad parameter
                    ' name still costs an open; the Using block disposes it.
                    scConnection.Open()

                    ' Build the where clause from the passed parameters
                    For Each prmLoop In aspParams
                        ' Check the parameter name conforms
                        If Not prmLoop.ParameterName.StartsWith("@") Then
                            Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & prmLoop.ParameterName)
                        End If

                        ' Append where condition to the where clause
                        lstrWhereClause.Add("[" & prmLoop.ParameterName.Trim("@"c) & "] = " & prmLoop.ParameterName)
                    Next prmLoop

                    ' Add the where clause
                    If lstrWhereClause.Count > 0 Then
                        strCommandText &= " WHERE " & Join(lstrWhereClause.ToArray(), " AND ")
                    End If

                    ' Create command object and assign parameters
                    Using cmdCommand As New SqlCommand(strCommandText, scConnection)
                        cmdCommand.CommandTimeout = 60
                        cmdCommand.Parameters.AddRange(aspParams)

                        ' Execute command
                        cmdCommand.ExecuteNonQuery()
                    End Using

                    ' Close connection to db
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerformanceLog.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformanceLog.Exception(ex)
                Throw New System.ApplicationException("clsDbPosKitItem.Delete: Error deleting data from table ""PosKitItem"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' The connection must already be open. The command fails if the connection has a pending local
    ''' transaction, since no transaction is set on it.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, _
                                  ByVal guidPosKitItemID As Guid)

        Using objPerformanceLog As New modPerformance.TraceObject()

            ' Declare local variables
            Dim strCommandText As String    'SQL command text for command

            Try
                ' Build command text
                strCommandText = "DELETE FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID"

                ' Create command object and assign parameters
                Using cmdCommand As New SqlCommand(strCommandText, scConnection)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)

                    ' Execute command
                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerformanceLog.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformanceLog.Exception(ex)
                Throw New System.ApplicationException("clsDbPosKitItem.Delete: Error deleting data from table ""PosKitItem"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' With no parameters no WHERE clause is added and every row in PosKitItem is deleted. The
    ''' connection must already be open. If it has a pending local transaction, the command fails,
    ''' because a command on such a connection must carry that transaction.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, _
                             ByVal ParamArray aspParams() As SqlParameter)

        Using objPerformanceLog As New modPerformance.TraceObject()

            ' Declare local variables
            Dim strCommandText As String    'SQL command text for command
            Dim prmLoop As SqlParameter     'Parameter loop iterator

            Dim lstrWhereClause As New List(Of String)    'Match clauses for where clause

            Try
                ' Build command text
                strCommandText = "DELETE FROM [PosKitItem]"

                ' Build the where clause from the passed parameters
                For Each prmLoop In aspParams
                    ' Check the parameter name conforms
                    If Not prmLoop.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & prmLoop.ParameterName)
                    End If

                    ' Append where condition to the where clause
                    lstrWhereClause.Add("[" & prmLoop.ParameterName.Trim("@"c) & "] = " & prmLoop.ParameterName)
                Next prmLoop

                ' Add the where clause
                If lstrWhereClause.Count > 0 Then
                    strCommandText &= " WHERE " & Join(lstrWhereClause.ToArray(), " AND ")
                End If

                ' Create command object and assign parameters
                Using cmdCommand As New SqlCommand(strCommandText, scConnection)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)

                    ' Execute command
                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerformanceLog.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformanceLog.Exception(ex)
                Throw New System.ApplicationException("clsDbPosKitItem.Delete: Error deleting data from table ""PosKitItem"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' stTransaction must belong to scConnection. The delete commits or rolls back with it.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, _
                                  ByVal stTransaction As SqlTransaction, _
                                  ByVal guidPosKitItemID As Guid)

        Using objPerformanceLog As New modPerformance.TraceObject()

            ' Declare local variables
            Dim strCommandText As String    'SQL command text for command

            Try
                ' Build command text
                strCommandText = "DELETE FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID"

                ' Create command object and assign parameters
                Using cmdCommand As New SqlCommand(strCommandText, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)

                    ' Execute command
                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerformanceLog.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformanceLog.Exception(ex)
                Throw New System.ApplicationException("clsDbPosKitItem.Delete: Error deleting data from table ""PosKitItem"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Same criteria rules as the other criteria deletes: with no parameters every row is deleted,
    ''' but inside stTransaction, so a rollback brings the rows back. The transaction must belong to
    ''' scConnection.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
                             ByVal ParamArray aspParams() As SqlParameter)

        Using objPerformanceLog As New modPerformance.TraceObject()

            ' Declare local variables
            Dim strCommandText As String    'SQL command text for command
            Dim prmLoop As SqlParameter     'Parameter loop iterator

            Dim lstrWhereClause As New List(Of String)    'Match clauses for where clause

            Try
                ' Build command text 
                strCommandText = "DELETE FROM [PosKitItem]"

                ' Build the where clause from the passed parameters
                For Each prmLoop In aspParams
                    ' Check the parameter name conforms
                    If Not prmLoop.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & prmLoop.ParameterName)
                    End If

                    ' Append where condition to the where clause
                    lstrWhereClause.Add("[" & prmLoop.ParameterName.Trim("@"c) & "] = " & prmLoop.ParameterName)
                Next prmLoop

                ' Add the where clause
                If lstrWhereClause.Count > 0 Then
                    strCommandText &= " WHERE " & Join(lstrWhereClause.ToArray(), " AND ")
                End If

                ' Create command object and assign parameters
                Using cmdCommand As New SqlCommand(strCommandText, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)

                    ' Execute command
                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerformanceLog.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformanceLog.Exception(ex)
                Throw New System.ApplicationException("clsDbPosKitItem.Delete: Error deleting data from table ""PosKitItem"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

#End Region


#Region "Private Functions"

    ''' <summary>
    ''' Searches only the rows already loaded in dtTable and never touches the database. Returns
    ''' Nothing when no row matches.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable( _
                            ByVal dtTable As clsDtPosKitItem, _
                            ByVal ParamArray aspParams() As SqlParameter) As clsDrPosKitItem

        Using objPerformanceLog As New modPerformance.TraceObject()

            ' Declare local iterators and readers etc
            Dim prmLoop As SqlParameter                        'Parameter loop iterator
            Dim drArray() As clsDrPosKitItem                 'Array of objects returned by filter

            ' Create an array for the select criteria (that will get built in the loop below)
            Dim lstrSelectCriteria As New List(Of String)

            ' The parameter name minus its first character is used directly as the column name in
            ' the DataTable.Select expression, and all conditions are joined with AND.
            Try
                ' Loop through the params building up a select condition for each
                For Each prmLoop In aspParams

                    ' Check the parameter name conforms
                    If Not prmLoop.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & prmLoop.ParameterName)
                    End If

                    ' Assign the value to the correct field name - depending on it's data type
                    If TypeOf prmLoop.Value Is String Then
                        ' The String test comes first so a numeric-looking string such as "123" is
                        ' quoted rather than falling into the IsNumeric branch. Single quotes are
                        ' doubled, so the value it's becomes 'it''s' in the filter expression.
                        lstrSelectCriteria.Add(prmLoop.ParameterName.Substring(1) & " = '" & CType(prmLoop.Value, String).Replace("'", "''") & "'")

                    ElseIf TypeOf prmLoop.Value Is Boolean Then
                        ' Boolean is tested before IsNumeric because IsNumeric returns True for a
                        ' Boolean. Concatenation gives True or False, which the filter syntax
                        ' accepts.
                        lstrSelectCriteria.Add(prmLoop.ParameterName.Substring(1) & " = " & CBool(prmLoop.Value))

                    ElseIf TypeOf prmLoop.Value Is Date Then
                        ' The invariant culture fixes the month and day order and the separators,
                        ' so the #...# literal parses the same under any machine locale.
                        lstrSelectCriteria.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, _
                                               prmLoop.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", prmLoop.Value))

                    ElseIf IsNumeric(prmLoop.Value) Then
                        ' The invariant number format keeps "." as the decimal separator, so 1.5
                        ' is not written as 1,5 under a comma-decimal culture.
                        lstrSelectCriteria.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, _
                                               prmLoop.ParameterName.Substring(1) & " = {0}", prmLoop.Value))

                    ElseIf TypeOf prmLoop.Value Is Guid Then
                        lstrSelectCriteria.Add(prmLoop.ParameterName.Substring(1) & " = '" & DirectCast(prmLoop.Value, Guid).ToString() & "'")

                    Else
                        ' Any other type ends here and raises an error, including the DBNull.Value
                        ' set by the nullable builders. This lookup cannot match NULL columns.
                        Throw New System.ApplicationException("Cannot select by data type '" & prmLoop.Value.GetType.ToString() & "' on field [" & prmLoop.ParameterName.Substring(1) & "]")
                    End If
                Next prmLoop

                ' Save the selected rows in the data array
                drArray = CType(dtTable.Select(Join(lstrSelectCriteria.ToArray(), " AND ")), clsDrPosKitItem())

                'Return the data row
                If (drArray Is Nothing) OrElse (drArray.Length = 0) Then
                    Return Nothing
                Else
                    ' Only the first match is returned and further matches are ignored. With no
                    ' parameters the expression is empty, Select returns every row, and the
                    ' table's first row comes back.
                    Return drArray(0)
                End If

            Catch ex As Threading.ThreadAbortException
                ' Rethrown without logging or wrapping, unlike the other handlers in this class.
                Throw
            Catch ex As Exception
                objPerformanceLog.Exception(ex)
                Throw New System.ApplicationException("clsDbPosKitItem.LookupDataRowFromTable: Error filtering data in table ""PosKitItem"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Uses the same filter rules as LookupDataRowFromTable but copies every match into a new
    ''' table. The source table is not changed, and edits to the returned rows do not reach it. With
    ''' no parameters all rows are copied.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable( _
                            ByVal dtTable As clsDtPosKitItem, _
                            ByVal ParamArray aspParams() As SqlParameter) As clsDtPosKitItem

        Using objPerformanceLog As New modPerformance.TraceObject()

            ' Declare local iterators and readers etc
            Dim lstrSelectCriteria As New List(Of String)      'Array for conditions to build select from
            Dim prmLoop As SqlParameter                      'Parameter loop iterator
            Dim drArray() As clsDrPosKitItem                 'Array of objects returned by filter
            Dim drSingle As clsDrPosKitItem                  'A single data row
            Dim dtTemp As clsDtPosKitItem                    'Temporary data table


            Try
                ' Create a new table to put the filtered results into
                dtTemp = New clsDtPosKitItem

                ' Loop through the params building up a select condition for each
                For Each prmLoop In aspParams

                    ' Check the parameter name conforms
                    If Not prmLoop.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & prmLoop.ParameterName)
                    End If

                    ' Assign the value to the correct field name - depending on it's data type
                    If TypeOf prmLoop.Value Is String Then
                        lstrSelectCriteria.Add(prmLoop.ParameterName.Substring(1) & " = '" & CType(prmLoop.Value, String).Replace("'", "''") & "'")

                    ElseIf TypeOf prmLoop.Value Is Boolean Then
                        lstrSelectCriteria.Add(prmLoop.ParameterName.Substring(1) & " = " & CBool(prmLoop.Value))

                    ElseIf TypeOf prmLoop.Value Is Date Then
                        lstrSelectCriteria.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, _
                                               prmLoop.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", prmLoop.Value))

                    ElseIf IsNumeric(prmLoop.Value) Then
                        lstrSelectCriteria.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, _
                                               prmLoop.ParameterName.Substring(1) & " = {0}", prmLoop.Value))

                    ElseIf TypeOf prmLoop.Value Is Guid Then
                        lstrSelectCriteria.Add(prmLoop.ParameterName.Substring(1) & " = '" & DirectCast(prmLoop.Value, Guid).ToString & "'")

                    Else
                        Throw New System.ApplicationException("Cannot select by data type '" & prmLoop.Value.GetType.ToString() & "' on field [" & prmLoop.ParameterName.Substring(1) & "]")
                    End If
                Next prmLoop

                ' Save the selected rows in the data array
                drArray = CType(dtTable.Select(Join(lstrSelectCriteria.ToArray(), " AND ")), clsDrPosKitItem())

                ' Assign the found rows to the data table
                If drArray IsNot Nothing Then
                    For Each drSingle In drArray
                        ' ImportRow copies each row's values and its RowState.
                        dtTemp.ImportRow(drSingle)
                    Next
                End If

            Catch ex As Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                objPerformanceLog.Exception(ex)
                Throw New System.ApplicationException("clsDbPosKitItem.LookupDataTableFromTable: Error filtering data in table ""PosKitItem"": " & ex.Message, ex)
            End Try

            ' Return the new data table of filtered results
            Return dtTemp
        End Using

    End Function

#End Region

#Region "Parameter Assignment"

    ''' <summary>
    ''' Every builder's name must equal its column name with a leading '@', because Fill, Delete and
    ''' Lookup derive the column reference from it.
    ''' </summary>
    Friend Shared Function ParamPosKitItemID( _
                             ByVal guidPosKitItemID As System.Guid _
                         ) As SqlParameter

        Return New SqlParameter With { _
            .ParameterName = "@PosKitItemID", _
            .SqlDbType = SqlDbType.UniqueIdentifier, _
            .Value = guidPosKitItemID _
        }
    End Function

    Friend Shared Function ParamPosKitID( _
                             ByVal guidPosKitID As System.Guid _
                         ) As SqlParameter

        Return New SqlParameter With { _
            .ParameterName = "@PosKitID", _
            .SqlDbType = SqlDbType.UniqueIdentifier, _
            .Value = guidPosKitID _
        }
    End Function

    Friend Shared Function ParamProductCode( _
                             ByVal strProductCode As System.String _
                         ) As SqlParameter

        Return New SqlParameter With { _
            .ParameterName = "@ProductCode", _
            .SqlDbType = SqlDbType.NVarChar, _
            .Value = strProductCode _
        }
    End Function

    Friend Shared Function LikeParamProductCode( _
                            ByVal strProductCode As System.String _
                        ) As SqlParameter

        ' Example: "AB%1" becomes "%AB[%]1%". The value then matches anywhere in the column, and a
        ' literal % in the input is not taken as a wildcard. This only has that effect in FillLike
        ' and FillLikeSort; the other methods compare with =, where the brackets and % are taken
        ' literally.
        Return New SqlParameter With { _
            .ParameterName = "@ProductCode", _
            .SqlDbType = SqlDbType.NVarChar, _
            .Value = "%" & strProductCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%" _
        }
    End Function

    Friend Shared Function ParamProductCategoryID( _
                             ByVal intProductCategoryID As System.Nullable(Of System.Int32) _
                         ) As SqlParameter

        Dim prmReturn As New SqlParameter()
        prmReturn.ParameterName = "@ProductCategoryID"
        prmReturn.SqlDbType = SqlDbType.Int

        ' A missing value is sent as DBNull.Value, because a SqlParameter whose Value is Nothing
        ' counts as no value supplied. The lookup methods reject DBNull values.
        If Not intProductCategoryID.HasValue Then
            prmReturn.Value = DBNull.Value
        Else
            prmReturn.Value = intProductCategoryID
        End If

        Return prmReturn
    End Function

    Friend Shared Function ParamProductTypeID( _
                             ByVal intProductTypeID As System.Nullable(Of System.Int32) _
                         ) As SqlParameter

        Dim prmReturn As New SqlParameter()
        prmReturn.ParameterName = "@ProductTypeID"
        prmReturn.SqlDbType = SqlDbType.Int

        If Not intProductTypeID.HasValue Then
            prmReturn.Value = DBNull.Value
        Else
            prmReturn.Value = intProductTypeID
        End If

        Return prmReturn
    End Function

    Friend Shared Function ParamProductLocationID( _
                             ByVal intProductLocationID As System.Nullable(Of System.Int32) _
                         ) As SqlParameter

        Dim prmReturn As New SqlParameter()
        prmReturn.ParameterName = "@ProductLocationID"
        prmReturn.SqlDbType = SqlDbType.Int

        If Not intProductLocationID.HasValue Then
            prmReturn.Value = DBNull.Value
        Else
            prmReturn.Value = intProductLocationID
        End If

        Return prmReturn
    End Function

    Friend Shared Function ParamProductGrade( _
                             ByVal strProductGrade As System.String _
                         ) As SqlParameter

        Dim prmReturn As New SqlParameter()
        prmReturn.ParameterName = "@ProductGrade"
        prmReturn.SqlDbType = SqlDbType.NVarChar

        ' Nothing becomes DBNull.Value for the same reason as in the nullable integer builders.
        If strProductGrade Is Nothing Then
            prmReturn.Value = DBNull.Value
        Else
            prmReturn.Value = strProductGrade
        End If

        Return prmReturn
    End Function

    Friend Shared Function LikeParamProductGrade( _
                            ByVal strProductGrade As System.String _
                        ) As SqlParameter

        ' Same wrapping as LikeParamProductCode: surrounding % for a contains-match, and an input
        ' % bracketed so it matches literally.
        Return New SqlParameter With { _
            .ParameterName = "@ProductGrade", _
            .SqlDbType = SqlDbType.NVarChar, _
            .Value = "%" & strProductGrade.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%" _
        }
    End Function

    Friend Shared Function ParamPosKitItemQty( _
                             ByVal decPosKitItemQty As System.Decimal _
                         ) As SqlParameter

        Return New SqlParameter With { _
            .ParameterName = "@PosKitItemQty", _
            .SqlDbType = SqlDbType.Decimal, _
            .Value = decPosKitItemQty _
        }
    End Function

    Friend Shared Function ParamPosKitItemTolerance( _
                             ByVal decPosKitItemTolerance As System.Decimal _
                         ) As SqlParameter

        Return New SqlParameter With { _
            .ParameterName = "@PosKitItemTolerance", _
            .SqlDbType = SqlDbType.Decimal, _
            .Value = decPosKitItemTolerance _
        }
    End Function

    ''' <summary>
    ''' The name matches the column spelling in the SELECT list, and the callers turn the name into
    ''' the column reference, so it cannot be changed here alone.
    ''' </summary>
    Friend Shared Function ParamPosKitItmeAllowInterchange( _
                             ByVal blnPosKitItmeAllowInterchange As System.Boolean _
                         ) As SqlParameter

        Return New SqlParameter With { _
            .ParameterName = "@PosKitItmeAllowInterchange", _
            .SqlDbType = SqlDbType.Bit, _
            .Value = blnPosKitItmeAllowInterchange _
        }
    End Function

    Friend Shared Function ParamPosKitItemIsActive( _
                             ByVal blnPosKitItemIsActive As System.Boolean _
                         ) As SqlParameter

        Return New SqlParameter With { _
            .ParameterName = "@PosKitItemIsActive", _
            .SqlDbType = SqlDbType.Bit, _
            .Value = blnPosKitItemIsActive _
        }
    End Function

#End Region

End Class
