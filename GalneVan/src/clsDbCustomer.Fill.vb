' Loads rows of the Customer table into a caller's DataSet under the table name "Customer", always
' selecting the same nineteen columns. Each overload builds a SELECT string, may add a WHERE
' clause made from SqlParameter names and an ORDER BY clause from caller text, then runs it
' through a SqlDataAdapter with a 60-second timeout. The overloads without scConnection open and
' close their own connection from g_strConnectionString. The overloads taking scConnection run on
' the caller's connection and leave its lifetime to the caller. The per-ID overloads bind a single
' @fldCustomerID value instead of building a filter, and every failure is traced through a
' TraceObject and rethrown as an ApplicationException wrapping the original, except thread aborts,
' which pass through unchanged.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbCustomer



#Region "Table CUSTOMER"
#Region "Fill Family"

    Friend Shared Sub Fill(dsDataSet As DataSet, ParamArray aspParams() As SqlParameter)
        ' tr lives for the whole call, so its disposal runs after the Try block on both the
        ' success and the failure paths.
        Using tr As New TraceObject

            Try
                Dim strSELECT As String
                Dim spParam As SqlParameter
                Dim alstStatement As New List(Of String)

                strSELECT = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

                'Build WHERE
                For Each spParam In aspParams
                    ' The name must start with '@' because it is used twice: stripped to form the
                    ' column and kept as is for the placeholder. This throw sits inside the Try,
                    ' so callers receive it wrapped by the general catch below with the
                    ' retrieval-error prefix.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Trim removes '@' from both ends of the name, so "@fldCustomerCity" yields
                    ' the clause "[fldCustomerCity] = @fldCustomerCity". The value itself stays in
                    ' the parameter and never enters the SQL text.
                    alstStatement.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If alstStatement.Count > 0 Then
                    ' Join puts " AND " between clauses, so two parameters give "WHERE
                    ' [fldCustomerCode] = @fldCustomerCode AND [fldCustomerActive] =
                    ' @fldCustomerActive". Skipping this step when there are no clauses avoids a
                    ' bare WHERE keyword.
                    strSELECT = strSELECT & " WHERE " & Join(alstStatement.ToArray, " AND ")
                End If

                ' This overload owns its connection: it is opened here, and the Using disposes it
                ' even if Fill throws, so the explicit Close below only runs on the success path.
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()

                    Using cmCommand As New SqlCommand(strSELECT, cnConnection)
                        ' CommandTimeout is in seconds; a query running past 60 raises a
                        ' SqlException, which the general catch wraps.
                        cmCommand.CommandTimeout = 60

                        ' The same SqlParameter objects that produced the WHERE text are bound
                        ' here, so placeholder names and parameters always match. A SqlParameter
                        ' can belong to only one command's collection at a time, so passing one
                        ' still held by another command makes AddRange throw.
                        cmCommand.Parameters.AddRange(aspParams)

                        Using adpAdapter As New SqlDataAdapter(cmCommand)
                            ' Fill creates the "Customer" table in the DataSet if it is absent and
                            ' otherwise adds the fetched rows to the existing table, so a caller
                            ' wanting only fresh rows must clear that table first. Because the
                            ' connection is already open, the adapter leaves it open.
                            adpAdapter.Fill(dsDataSet, "Customer")
                        End Using
                    End Using

                    cnConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' Thread aborts are traced and rethrown as is, so they are not wrapped into an
                ' ApplicationException by the general handler below.
                tr.Exception(ex)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                ' Any other failure, including the missing-'@' check above, is traced and replaced
                ' by an ApplicationException carrying the original as InnerException.
                Throw New ApplicationException("clsDbCustomer.Fill: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same filter as Fill. strOrderBy is appended verbatim after ORDER BY, so it must be valid SQL
    ''' order text such as "[fldCustomerName] DESC".
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams() As SqlParameter)
        Using tr As New TraceObject

            Try
                Dim strSELECT As String
                Dim spParam As SqlParameter
                Dim alstStatement As New List(Of String)

                strSELECT = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

                'Build WHERE
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    alstStatement.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If alstStatement.Count > 0 Then
                    strSELECT = strSELECT & " WHERE " & Join(alstStatement.ToArray, " AND ")
                End If

                ' When strOrderBy is Nothing or empty, ORDER BY (SELECT NULL) keeps the statement
                ' valid after the keyword already appended, while imposing no defined order. For
                ' example, strOrderBy "[fldCustomerCity], [fldCustomerName]" with one parameter
                ' gives "... WHERE [fldCustomerCode] = @fldCustomerCode ORDER BY
                ' [fldCustomerCity], [fldCustomerName]".
                strSELECT = strSELECT & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()

                    Using cmCommand As New SqlCommand(strSELECT, cnConnection)
                        cmCommand.CommandTimeout = 60

                        ' The parameters are bound after the ORDER BY text is appended. strOrderBy
                        ' carries no parameters, so only the filter values are sent separately
                        ' from the SQL.
                        cmCommand.Parameters.AddRange(aspParams)

                        Using adpAdapter As New SqlDataAdapter(cmCommand)
                            adpAdapter.Fill(dsDataSet, "Customer")
                        End Using
                    End Using

                    cnConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tr.Exception(ex)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Fill: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Works like the filtered Fill, but a parameter whose value is a String is matched with LIKE
    ''' instead of =. The caller therefore controls matching through wildcards such as % and _
    ''' placed in the value, while non-string values such as numbers or booleans still use equality.
    ''' </summary>
    Friend Shared Sub FillLike(dsDataSet As DataSet, ParamArray aspParams() As SqlParameter)
        Using tr As New TraceObject

            Try
                Dim strSELECT As String
                Dim spParam As SqlParameter
                Dim alstStatement As New List(Of String)

                strSELECT = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

                'Build WHERE
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The choice is made per parameter on the runtime type of Value.
                    ' "@fldCustomerName" = "Sm%" becomes "[fldCustomerName] LIKE
                    ' @fldCustomerName", while "@fldCustomerActive" = True becomes
                    ' "[fldCustomerActive] = @fldCustomerActive". A Nothing or DBNull value is not
                    ' a String and takes the = form.
                    If TypeOf spParam.Value Is String Then
                        alstStatement.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        alstStatement.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If alstStatement.Count > 0 Then
                    strSELECT = strSELECT & " WHERE " & Join(alstStatement.ToArray, " AND ")
                End If

                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()

                    Using cmCommand As New SqlCommand(strSELECT, cnConnection)
                        cmCommand.CommandTimeout = 60

                        ' These are the same parameter objects inspected above, so each LIKE or =
                        ' clause has exactly one bound value.
                        cmCommand.Parameters.AddRange(aspParams)

                        Using adpAdapter As New SqlDataAdapter(cmCommand)
                            adpAdapter.Fill(dsDataSet, "Customer")
                        End Using
                    End Using

                    cnConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tr.Exception(ex)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Fill: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines the LIKE filtering of FillLike with the ORDER BY handling of FillSort, appending
    ''' strOrderBy after the WHERE clause exactly as given.
    ''' </summary>
    Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams() As SqlParameter)
        Using tr As New TraceObject

            Try
                Dim strSELECT As String
                Dim spParam As SqlParameter
                Dim alstStatement As New List(Of String)

                strSELECT = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

                'Build WHERE
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' A String value without wildcards makes LIKE compare against the whole column
                    ' text, so "Smith" finds names equal to Smith rather than names starting with
                    ' it.
                    If TypeOf spParam.Value Is String Then
                        alstStatement.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        alstStatement.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If alstStatement.Count > 0 Then
                    strSELECT = strSELECT & " WHERE " & Join(alstStatement.ToArray, " AND ")
                End If

                ' This is appended last because ORDER BY must follow WHERE in T-SQL. An empty
                ' strOrderBy again falls back to (SELECT NULL).
                strSELECT = strSELECT & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()

                    Using cmCommand As New SqlCommand(strSELECT, cnConnection)
                        cmCommand.CommandTimeout = 60

                        cmCommand.Parameters.AddRange(aspParams)

                        Using adpAdapter As New SqlDataAdapter(cmCommand)
                            adpAdapter.Fill(dsDataSet, "Customer")
                        End Using
                    End Using

                    cnConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tr.Exception(ex)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Fill: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region
#Region "Fill Individual"

    ''' <summary>
    ''' Loads the rows whose [fldCustomerID] equals lngfldCustomerID, with no filter built by the
    ''' caller. Passing a Long as the second argument selects this overload over the ParamArray one.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, lngfldCustomerID As Long)
        Using tr As New TraceObject

            Try
                Dim strSELECT As String

                strSELECT = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer] WHERE [fldCustomerID] = @fldCustomerID"

                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()

                    Using cmCommand As New SqlCommand(strSELECT, cnConnection)
                        cmCommand.CommandTimeout = 60

                        ' AddWithValue infers the SQL type from the Long argument, so the
                        ' placeholder is sent as bigint.
                        cmCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)

                        Using adpAdapter As New SqlDataAdapter(cmCommand)
                            adpAdapter.Fill(dsDataSet, "Customer")
                        End Using
                    End Using

                    cnConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tr.Exception(ex)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Fill: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' This single-ID variant adds an ORDER BY: the order text is concatenated onto the fixed
    ''' SELECT, falling back to (SELECT NULL) when it is empty.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, lngfldCustomerID As Long)
        Using tr As New TraceObject

            Try
                Dim strSELECT As String

                strSELECT = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer] WHERE [fldCustomerID] = @fldCustomerID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()

                    Using cmCommand As New SqlCommand(strSELECT, cnConnection)
                        cmCommand.CommandTimeout = 60

                        cmCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)

                        Using adpAdapter As New SqlDataAdapter(cmCommand)
                            adpAdapter.Fill(dsDataSet, "Customer")
                        End Using
                    End Using

                    cnConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tr.Exception(ex)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Fill: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region
#Region "Fill Family (externally supplied SqlConnection)"

    ''' <summary>
    ''' Loads every Customer row over the caller's connection with no filter. The connection is
    ''' neither opened, closed nor disposed here, so managing it stays with the caller.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection)
        Using tr As New TraceObject

            Try
                Dim strSELECT As String

                strSELECT = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

                Using cmCommand As New SqlCommand(strSELECT, scConnection)
                    cmCommand.CommandTimeout = 60

                    Using adpAdapter As New SqlDataAdapter(cmCommand)
                        ' If scConnection is closed, the adapter opens it for this Fill and closes
                        ' it again afterwards; if it is already open, it is left open.
                        adpAdapter.Fill(dsDataSet, "Customer")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tr.Exception(ex)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Fill: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Performs an unfiltered load over the caller's connection, ordered by strOrderBy, or by
    ''' (SELECT NULL) when that is empty.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection)
        Using tr As New TraceObject

            Try
                Dim strSELECT As String

                strSELECT = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmCommand As New SqlCommand(strSELECT, scConnection)
                    cmCommand.CommandTimeout = 60

                    Using adpAdapter As New SqlDataAdapter(cmCommand)
                        adpAdapter.Fill(dsDataSet, "Customer")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tr.Exception(ex)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Fill: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Applies the same equality filter as the self-connecting Fill, run on scConnection. The WHERE
    ''' text is built before the command is created, so a rejected parameter name causes no work on
    ''' the connection.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)
        Using tr As New TraceObject

            Try
                Dim strSELECT As String
                Dim spParam As SqlParameter
                Dim alstStatement As New List(Of String)

                strSELECT = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

                'Build WHERE
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    alstStatement.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If alstStatement.Count > 0 Then
                    strSELECT = strSELECT & " WHERE " & Join(alstStatement.ToArray, " AND ")
                End If

                Using cmCommand As New SqlCommand(strSELECT, scConnection)
                    cmCommand.CommandTimeout = 60

                    ' From here the parameters belong to this command's collection until the
                    ' command is disposed at the end of the Using.
                    cmCommand.Parameters.AddRange(aspParams)

                    Using adpAdapter As New SqlDataAdapter(cmCommand)
                        adpAdapter.Fill(dsDataSet, "Customer")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tr.Exception(ex)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Fill: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs an equality filter plus ORDER BY on the caller's connection, with the clauses in the
    ''' order SELECT, WHERE, then ORDER BY.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)
        Using tr As New TraceObject

            Try
                Dim strSELECT As String
                Dim spParam As SqlParameter
                Dim alstStatement As New List(Of String)

                strSELECT = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

                'Build WHERE
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    alstStatement.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If alstStatement.Count > 0 Then
                    strSELECT = strSELECT & " WHERE " & Join(alstStatement.ToArray, " AND ")
                End If

                strSELECT = strSELECT & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmCommand As New SqlCommand(strSELECT, scConnection)
                    cmCommand.CommandTimeout = 60

                    cmCommand.Parameters.AddRange(aspParams)

                    Using adpAdapter As New SqlDataAdapter(cmCommand)
                        adpAdapter.Fill(dsDataSet, "Customer")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tr.Exception(ex)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Fill: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the LIKE-for-strings filtering on the caller's connection, building the same clauses as
    ''' FillLike.
    ''' </summary>
    Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)
        Using tr As New TraceObject

            Try
                Dim strSELECT As String
                Dim spParam As SqlParameter
                Dim alstStatement As New List(Of String)

                strSELECT = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

                'Build WHERE
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' This is the same String test as in FillLike: only a String Value switches
                    ' the clause to LIKE.
                    If TypeOf spParam.Value Is String Then
                        alstStatement.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        alstStatement.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If alstStatement.Count > 0 Then
                    strSELECT = strSELECT & " WHERE " & Join(alstStatement.ToArray, " AND ")
                End If

                Using cmCommand As New SqlCommand(strSELECT, scConnection)
                    cmCommand.CommandTimeout = 60

                    cmCommand.Parameters.AddRange(aspParams)

                    Using adpAdapter As New SqlDataAdapter(cmCommand)
                        adpAdapter.Fill(dsDataSet, "Customer")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tr.Exception(ex)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Fill: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' This variant combines all the options: the LIKE-for-strings filter, the ORDER BY text and
    ''' the caller's connection.
    ''' </summary>
    Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)
        Using tr As New TraceObject

            Try
                Dim strSELECT As String
                Dim spParam As SqlParameter
                Dim alstStatement As New List(Of String)

                strSELECT = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

                'Build WHERE
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    If TypeOf spParam.Value Is String Then
                        alstStatement.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        alstStatement.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If alstStatement.Count > 0 Then
                    strSELECT = strSELECT & " WHERE " & Join(alstStatement.ToArray, " AND ")
                End If

                ' With no parameters this still yields a valid query: the base SELECT followed
                ' directly by ORDER BY.
                strSELECT = strSELECT & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmCommand As New SqlCommand(strSELECT, scConnection)
                    cmCommand.CommandTimeout = 60

                    cmCommand.Parameters.AddRange(aspParams)

                    Using adpAdapter As New SqlDataAdapter(cmCommand)
                        adpAdapter.Fill(dsDataSet, "Customer")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tr.Exception(ex)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Fill: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region
#Region "Fill Individual (externally supplied SqlConnection)"

    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, lngfldCustomerID As Long)
        Using tr As New TraceObject

            Try
                Dim strSELECT As String

                strSELECT = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer] WHERE [fldCustomerID] = @fldCustomerID"

                Using cmCommand As New SqlCommand(strSELECT, scConnection)
                    cmCommand.CommandTimeout = 60

                    cmCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)

                    Using adpAdapter As New SqlDataAdapter(cmCommand)
                        ' Repeat calls for different IDs into one DataSet accumulate their rows in
                        ' the same Customer table.
                        adpAdapter.Fill(dsDataSet, "Customer")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' Thread aborts pass through unchanged, while other errors arrive as an
                ' ApplicationException with the original as InnerException, the same contract as
                ' the other overloads.
                tr.Exception(ex)
                Throw
            Catch ex As Exception
                tr.Exception(ex)
                Throw New ApplicationException("clsDbCustomer.Fill: Error retrieving data from table ""Customer"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region
#End Region


End Class
