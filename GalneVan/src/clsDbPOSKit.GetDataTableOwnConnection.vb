' Reads rows of the POSKit table through ADO.NET into either a clsDtPOSKit table or a clsDsPOSKit
' dataset, selecting the same fifteen-column list in every query. The filtering overloads turn
' each SqlParameter's name into a column condition, and the conditions are joined with AND. Plain
' variants compare with =, while the Like variants use LIKE for string values. The Sort variants
' append an ORDER BY clause that CheckPOSKitOrderBy vets or defaults. Each method opens its own
' connection from g_strConnectionString and runs one query with a five-second timeout, so calls
' share no state beyond that string and the sort pattern. Inside each Try block, a thread abort is
' reported and rethrown unchanged; any other exception, including the method's own validation
' errors, is reported to the TraceObject and wrapped in an ApplicationException.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Partial Public NotInheritable Class clsDbPOSKit

#Region "GetDataTable"

    Friend Shared Function GetDataTable(ParamArray aspParams As SqlParameter()) As clsDtPOSKit
        ' The Using encloses the Try, so the catch blocks report to this TraceObject before it is
        ' disposed, on success and failure alike.
        Using objPerfomance As TraceObject = New TraceObject

            Try

                ' Holds one condition per parameter, kept in the order the caller passed them.
                Dim lstParams As New List(Of String)
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                For Each param As SqlParameter In aspParams
                    ' This throw happens inside the Try, so the general handler below catches and
                    ' wraps it. A caller passing "ProductCode" without '@' sees the message
                    ' prefixed with "clsDbPOSKit.GetDataTable: Error retrieving data from table
                    ' "POSKit": ".
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    End If
                    ' Trim strips '@' from both ends of the name to form the column name. Only the
                    ' name enters the SQL text; the value always travels as a bound parameter.
                    lstParams.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                Next
                ' With zero parameters no WHERE is added, and every row is returned. Two
                ' parameters, @ProductCode and @POSKitIsActive, give "WHERE [ProductCode] =
                ' @ProductCode AND [POSKitIsActive] = @POSKitIsActive". A DBNull value still takes
                ' the = form, which under SQL Server's default ANSI_NULLS setting matches no row.
                If lstParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If


                ' A new connection is opened per call and disposed at End Using, so nothing is
                ' held open between calls.
                Using objConnection As New SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlCommand(strSQL, objConnection)
                        ' The timeout is in seconds. A query running longer raises a SqlException,
                        ' which the general handler below wraps.
                        objCommand.CommandTimeout = 5
                        ' AddRange adds the caller's SqlParameter objects themselves. A
                        ' SqlParameter that another command's collection already holds makes this
                        ' call throw, so each call needs parameters that belong to no other
                        ' collection.
                        objCommand.Parameters.AddRange(aspParams)
                        Using objAdaptor As New SqlDataAdapter(objCommand)
                            Dim objTable As New clsDtPOSKit
                            ' The connection is already open, so Fill leaves it open. The filled
                            ' table is disconnected and stays usable after the adapter, command
                            ' and connection are disposed.
                            objAdaptor.Fill(objTable)
                            ' Assigning to the function name sets the return value, which the
                            ' caller receives once the Using blocks have exited.
                            GetDataTable = objTable
                        End Using
                    End Using
                    objConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' This handler sits before the general one so that a thread abort is rethrown as
                ' itself instead of being wrapped.
                objPerfomance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfomance.Exception(ex)
                ' The original exception is kept as InnerException, so SqlException details such
                ' as the server error number stay reachable.
                Throw New ApplicationException("clsDbPOSKit.GetDataTable: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataTableSort(strOrderBy As String, ParamArray aspParams As SqlParameter()) As clsDtPOSKit
        Using objPerfomance As TraceObject = New TraceObject

            Try

                Dim lstParams As New List(Of String)
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                For Each param As SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    End If
                    lstParams.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                Next
                If lstParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If

                ' ORDER BY has to follow the WHERE clause, so it is appended last. A clause that
                ' CheckPOSKitOrderBy rejects throws here, before any connection is opened, and
                ' reaches the caller wrapped by the handler below.
                strSQL &= " ORDER BY " & CheckPOSKitOrderBy(strOrderBy)
                Using objConnection As New SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlCommand(strSQL, objConnection)
                        objCommand.CommandTimeout = 5
                        objCommand.Parameters.AddRange(aspParams)
                        Using objAdaptor As New SqlDataAdapter(objCommand)
                            Dim objTable As New clsDtPOSKit
                            objAdaptor.Fill(objTable)
                            GetDataTableSort = objTable
                        End Using
                    End Using
                    objConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfomance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataTable: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataTableLike(ParamArray aspParams As SqlParameter()) As clsDtPOSKit
        Using objPerfomance As TraceObject = New TraceObject

            Try

                Dim lstParams As New List(Of String)
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                For Each param As SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value. A String gets LIKE;
                    ' Nothing, DBNull, Guid, Boolean, numbers and dates get =.
                    If TypeOf param.Value Is String Then
                        ' Any '%', '_' or '[' inside the value acts as a LIKE pattern character. A
                        ' value such as "A1" with none of them matches only "A1", apart from SQL
                        ' Server ignoring trailing spaces.
                        lstParams.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                    Else
                        lstParams.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next
                If lstParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If

                Using objConnection As New SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlCommand(strSQL, objConnection)
                        objCommand.CommandTimeout = 5
                        objCommand.Parameters.AddRange(aspParams)
                        Using objAdaptor As New SqlDataAdapter(objCommand)
                            Dim objTable As New clsDtPOSKit
                            objAdaptor.Fill(objTable)
                            GetDataTableLike = objTable
                        End Using
                    End Using
                    objConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfomance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataTable: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE filtering of GetDataTableLike with the ORDER BY handling of
    ''' GetDataTableSort.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ParamArray aspParams As SqlParameter()) As clsDtPOSKit
        Using objPerfomance As TraceObject = New TraceObject

            Try

                Dim lstParams As New List(Of String)
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                For Each param As SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    End If
                    If TypeOf param.Value Is String Then
                        lstParams.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                    Else
                        lstParams.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next
                If lstParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If

                ' The sort clause is validated before the connection opens, so a rejected clause
                ' costs no round trip.
                strSQL &= " ORDER BY " & CheckPOSKitOrderBy(strOrderBy)
                Using objConnection As New SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlCommand(strSQL, objConnection)
                        objCommand.CommandTimeout = 5
                        objCommand.Parameters.AddRange(aspParams)
                        Using objAdaptor As New SqlDataAdapter(objCommand)
                            Dim objTable As New clsDtPOSKit
                            objAdaptor.Fill(objTable)
                            GetDataTableLikeSort = objTable
                        End Using
                    End Using
                    objConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfomance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataTable: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the rows whose POSKitID equals the given Guid, or an empty clsDtPOSKit when none
    ''' match. No WHERE clause is built from parameter names in this overload.
    ''' </summary>
    Friend Shared Function GetDataTable(guidPOSKitID As Guid) As clsDtPOSKit
        Using objPerfomance As TraceObject = New TraceObject

            Try

                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit] WHERE [POSKitID] = @POSKitID"
                Using objConnection As New SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlCommand(strSQL, objConnection)
                        objCommand.CommandTimeout = 5
                        ' AddWithValue infers the SQL type from the Guid, so the parameter is sent
                        ' as a uniqueidentifier.
                        objCommand.Parameters.AddWithValue("@POSKitID", guidPOSKitID)
                        Using objAdaptor As New SqlDataAdapter(objCommand)
                            Dim objTable As New clsDtPOSKit
                            objAdaptor.Fill(objTable)
                            GetDataTable = objTable
                        End Using
                    End Using
                    objConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfomance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataTable: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' This is the Guid lookup of GetDataTable(Guid) with a vetted sort. Null or empty strOrderBy
    ''' sorts by POSKitID.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, guidPOSKitID As Guid) As clsDtPOSKit
        Using objPerfomance As TraceObject = New TraceObject

            Try

                ' CheckPOSKitOrderBy runs while this string is being built, before the connection
                ' opens, so an invalid clause fails without reaching the database.
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit] WHERE [POSKitID] = @POSKitID ORDER BY " & CheckPOSKitOrderBy(strOrderBy)
                Using objConnection As New SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlCommand(strSQL, objConnection)
                        objCommand.CommandTimeout = 5
                        objCommand.Parameters.AddWithValue("@POSKitID", guidPOSKitID)
                        Using objAdaptor As New SqlDataAdapter(objCommand)
                            Dim objTable As New clsDtPOSKit
                            objAdaptor.Fill(objTable)
                            GetDataTableSort = objTable
                        End Using
                    End Using
                    objConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfomance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataTable: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

#Region "GetDataSet"

    ''' <summary>
    ''' Loads the whole POSKit table, unfiltered and in server order, into a new clsDsPOSKit.
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsPOSKit
        Using objPerfomance As TraceObject = New TraceObject

            Try

                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                Using objConnection As New SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlCommand(strSQL, objConnection)
                        objCommand.CommandTimeout = 5
                        Using objAdaptor As New SqlDataAdapter(objCommand)
                            Dim objDataSet As New clsDsPOSKit
                            ' Rows go into the dataset's table named "POSKit", which the adapter
                            ' creates if the dataset has no table of that name.
                            objAdaptor.Fill(objDataSet, "POSKit")
                            GetDataSet = objDataSet
                        End Using
                    End Using
                    objConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfomance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataSet: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads the whole table into a dataset, ordered by the vetted strOrderBy, or by POSKitID when
    ''' strOrderBy is null or empty.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String) As clsDsPOSKit
        Using objPerfomance As TraceObject = New TraceObject

            Try

                ' The sort clause is checked while this string is built, so an invalid clause is
                ' reported before any connection is made.
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit] ORDER BY " & CheckPOSKitOrderBy(strOrderBy)
                Using objConnection As New SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlCommand(strSQL, objConnection)
                        objCommand.CommandTimeout = 5
                        Using objAdaptor As New SqlDataAdapter(objCommand)
                            Dim objDataSet As New clsDsPOSKit
                            objAdaptor.Fill(objDataSet, "POSKit")
                            GetDataSetSort = objDataSet
                        End Using
                    End Using
                    objConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfomance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataSet: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds the same AND-joined equality filter as GetDataTable, but fills the "POSKit" table of
    ''' a new clsDsPOSKit. Calling it with no arguments resolves to the parameterless GetDataSet
    ''' overload, which returns the whole table.
    ''' </summary>
    Friend Shared Function GetDataSet(ParamArray aspParams As SqlParameter()) As clsDsPOSKit
        Using objPerfomance As TraceObject = New TraceObject

            Try

                Dim lstParams As New List(Of String)
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                For Each param As SqlParameter In aspParams
                    ' As in the table variants, this throw is caught and wrapped by the general
                    ' handler, this time with the GetDataSet prefix.
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    End If
                    lstParams.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                Next
                If lstParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If

                Using objConnection As New SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlCommand(strSQL, objConnection)
                        objCommand.CommandTimeout = 5
                        objCommand.Parameters.AddRange(aspParams)
                        Using objAdaptor As New SqlDataAdapter(objCommand)
                            Dim objDataSet As New clsDsPOSKit
                            objAdaptor.Fill(objDataSet, "POSKit")
                            GetDataSet = objDataSet
                        End Using
                    End Using
                    objConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfomance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataSet: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataSetSort(strOrderBy As String, ParamArray aspParams As SqlParameter()) As clsDsPOSKit
        Using objPerfomance As TraceObject = New TraceObject

            Try

                Dim lstParams As New List(Of String)
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                For Each param As SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    End If
                    lstParams.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                Next
                If lstParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If

                strSQL &= " ORDER BY " & CheckPOSKitOrderBy(strOrderBy)
                Using objConnection As New SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlCommand(strSQL, objConnection)
                        objCommand.CommandTimeout = 5
                        objCommand.Parameters.AddRange(aspParams)
                        Using objAdaptor As New SqlDataAdapter(objCommand)
                            Dim objDataSet As New clsDsPOSKit
                            objAdaptor.Fill(objDataSet, "POSKit")
                            GetDataSetSort = objDataSet
                        End Using
                    End Using
                    objConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfomance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataSet: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' This is the dataset form of GetDataTableLike: string values are matched with LIKE, and all
    ''' other values with =.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ParamArray aspParams As SqlParameter()) As clsDsPOSKit
        Using objPerfomance As TraceObject = New TraceObject

            Try

                Dim lstParams As New List(Of String)
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                For Each param As SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    End If
                    ' Only a String value switches to LIKE. A string column searched with a
                    ' non-string value, such as a DBNull, still uses =.
                    If TypeOf param.Value Is String Then
                        lstParams.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                    Else
                        lstParams.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next
                If lstParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If

                Using objConnection As New SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlCommand(strSQL, objConnection)
                        objCommand.CommandTimeout = 5
                        objCommand.Parameters.AddRange(aspParams)
                        Using objAdaptor As New SqlDataAdapter(objCommand)
                            Dim objDataSet As New clsDsPOSKit
                            objAdaptor.Fill(objDataSet, "POSKit")
                            GetDataSetLike = objDataSet
                        End Using
                    End Using
                    objConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfomance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataSet: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' This is the dataset form of GetDataTableLikeSort, with LIKE filtering for strings and the
    ''' ORDER BY clause added after the WHERE.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, ParamArray aspParams As SqlParameter()) As clsDsPOSKit
        Using objPerfomance As TraceObject = New TraceObject

            Try

                Dim lstParams As New List(Of String)
                Dim strSQL As String = "SELECT [POSKitID], [ProductCode], [POSKitDescription], [POSKitAltDescription], [POSKitStartDate], [POSKitEndDate], [POSKitDateDependent], [POSKitCost], [POSKitAllowInterchange], [POSKitIsActive], [POSKitCreated], [POSKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder] FROM [POSKit]"
                For Each param As SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    End If
                    If TypeOf param.Value Is String Then
                        lstParams.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                    Else
                        lstParams.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next
                If lstParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If

                ' Both the WHERE and the ORDER BY are built before the connection opens, so any
                ' name or sort error surfaces without contacting the server.
                strSQL &= " ORDER BY " & CheckPOSKitOrderBy(strOrderBy)
                Using objConnection As New SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlCommand(strSQL, objConnection)
                        objCommand.CommandTimeout = 5
                        objCommand.Parameters.AddRange(aspParams)
                        Using objAdaptor As New SqlDataAdapter(objCommand)
                            Dim objDataSet As New clsDsPOSKit
                            objAdaptor.Fill(objDataSet, "POSKit")
                            GetDataSetLikeSort = objDataSet
                        End Using
                    End Using
                    objConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfomance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfomance.Exception(ex)
                Throw New ApplicationException("clsDbPOSKit.GetDataSet: Error retrieving data from table ""POSKit"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

    ' Only column names, brackets, dots, commas, spaces and ASC/DESC may appear in a sort clause.
    Private Shared Function CheckPOSKitOrderBy(strOrderBy As String) As String
        ' \w also admits digits and underscores, so "2 DESC" passes and sorts by the second
        ' selected column. Any semicolon, quote, parenthesis or hyphen fails the match. Null or
        ' empty input falls back to sorting by POSKitID.
        If String.IsNullOrEmpty(strOrderBy) Then Return "[POSKitID]"
        ' Regex.IsMatch uses the shared g_strOrderByListPattern with default options, so matching
        ' is case-sensitive unless the pattern itself says otherwise.
        If Not String.IsNullOrEmpty(strOrderBy) AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
            ' Callers invoke this check inside their own Try blocks, so this exception reaches
            ' their callers wrapped in a second ApplicationException that carries the method
            ' prefix.
            Throw New ApplicationException("Invalid sort clause: " & strOrderBy)
        End If
        ' The accepted clause is returned unchanged, including any surrounding spaces, and is
        ' spliced verbatim after ORDER BY. For example, "[POSKitDescription] DESC, [POSKitID]"
        ' yields "... ORDER BY [POSKitDescription] DESC, [POSKitID]".
        Return strOrderBy
    End Function

End Class
