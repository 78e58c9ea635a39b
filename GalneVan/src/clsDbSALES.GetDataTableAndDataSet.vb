' Reads rows of the SALES table into typed containers, either a clsDtSALES table or a clsDsSALES
' set, chosen by sale ID, by filters built from caller-supplied SqlParameters, or unfiltered, each
' with an optional sort. Every method builds one SELECT over the same fixed column list, opens its
' own connection from g_strConnectionString, runs the query through a SqlDataAdapter with a
' five-second command timeout, and closes the connection before returning. The sort variants pass
' the caller's ORDER BY text through CheckOrderByClause before any connection opens, because that
' text is concatenated into the SQL rather than bound. Failures are passed to a
' modPerformance.TraceObject and then rethrown as an ApplicationException that wraps the original,
' except ThreadAbortException, which is rethrown unchanged. Calls share nothing beyond the
' connection string and the order-by pattern.
Option Strict On
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbSALES

#Region "CRUD"

    ''' <summary>
    ''' Accepts only a comma-separated list of column names, each plain or bracketed, optionally
    ''' dotted and followed by ASC or DESC. So "[fldSaleDateTime] DESC, fldSaleID" passes, and
    ''' anything with quotes, semicolons, dashes, parentheses or further words is rejected. Nothing
    ''' and the empty string both throw, since the pattern needs at least one column name. Column names are not checked here, so an unknown column fails later at
    ''' the server.
    ''' </summary>
    Private Shared Function CheckOrderByClause(ByVal strOrderBy As String) As String
        If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then _
            Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        ' The validated text comes back unchanged so callers can append it directly. The
        ' ApplicationException above is raised inside each caller's Try, so the caller's general
        ' catch rewraps it.
        Return strOrderBy
    End Function

    ''' <summary>
    ''' Returns SALES rows as a clsDtSALES, with one condition per supplied parameter. The
    ''' parameter's name, minus '@', names the column, and its value is bound rather than inlined.
    ''' String values are matched with LIKE and all other values with =, and the conditions are
    ''' ANDed. With no parameters there is no WHERE, and every row is returned.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDtSALES
        ' The Using disposes the timing object when the method leaves, whether it returns or
        ' throws, so both catch blocks can report to it first.
        Using loTiming As New modPerformance.TraceObject
            Try
                Dim lstrSQL As String
                Dim lspParam As SqlParameter
                Dim llstOrParts As New List(Of String)

                ' The column list is written out separately in each method of this file, so a
                ' column added to SALES must be added to every copy before it is returned.
                lstrSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"

                'Form clauses for the 'where' part of the select statement.
                For Each lspParam In aspParams
                    ' This check runs first because the name is used twice below: stripped, as the
                    ' column, and unchanged, as the placeholder. A name without '@' would not work
                    ' as a placeholder in the SQL text.
                    If Not lspParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)

                    ' The choice follows the runtime type of Value. A String "AB1%" for
                    ' @fldSalePostcode yields "[fldSalePostcode] LIKE @fldSalePostcode", while an
                    ' Integer 3 for @fldSalesShiftID yields "[fldSalesShiftID] =
                    ' @fldSalesShiftID". A Value of Nothing is not a String, so it takes the =
                    ' form. Wildcards must already be in the string; none are added.
                    If TypeOf lspParam.Value Is String Then
                        ' Trim removes '@' from both ends of the name, so "@fldSaleID" gives the
                        ' column "fldSaleID". That result must be an existing SALES column, or the
                        ' server rejects the query.
                        llstOrParts.Add("[" & lspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & lspParam.ParameterName)
                    Else
                        llstOrParts.Add("[" & lspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & lspParam.ParameterName)
                    End If

                Next

                'Add the where statement parts to the select statement.
                If (llstOrParts.Count > 0) Then
                    ' With the two parameters above, this appends " WHERE [fldSalePostcode] LIKE
                    ' @fldSalePostcode AND [fldSalesShiftID] = @fldSalesShiftID", so a row is
                    ' returned only when every condition holds.
                    lstrSQL &= " WHERE " & Join(llstOrParts.ToArray, " AND ")
                End If

                ' Each call gets a fresh connection. The nested Using blocks dispose the command,
                ' adapter and connection even when Fill throws.
                Using lconData As New SqlConnection(g_strConnectionString)
                    ' The connection is opened here, so the adapter finds it open, leaves it open
                    ' after Fill, and the explicit Close below ends it.
                    lconData.Open()

                    'Create the DataAdapter & DataTable.
                    Using lcmdData As New SqlCommand(lstrSQL, lconData)
                        ' CommandTimeout is in seconds. A query that runs past five seconds raises
                        ' a SqlException, which the general catch below wraps.
                        lcmdData.CommandTimeout = 5
                        ' The caller's own parameter objects are attached to this command, which
                        ' binds the placeholders written above. ADO.NET throws an
                        ' ArgumentException for a parameter that already belongs to another
                        ' command's collection.
                        lcmdData.Parameters.AddRange(aspParams)

                        Using ldaData As SqlDataAdapter = New SqlDataAdapter(lcmdData)
                            ' Assigning to the function name sets the return value. If Fill
                            ' throws, the rethrow below means the partly filled table never
                            ' reaches the caller.
                            GetDataTableLike = New clsDtSALES
                            ldaData.Fill(GetDataTableLike)
                        End Using
                    End Using

                    ' Close handles the normal path; on an exception, the enclosing Using closes
                    ' the connection instead.
                    lconData.Close()
                End Using

            Catch exp2 As Threading.ThreadAbortException
                loTiming.Exception(exp2)
                ' The abort is rethrown as is, so it keeps its own type and is not turned into an
                ' ApplicationException.
                Throw

            Catch exp As Exception
                loTiming.Exception(exp)
                ' Any other failure reaches the caller as an ApplicationException that carries the
                ' original message and holds the original exception as InnerException. This covers
                ' a bad parameter name, a connection error, an unknown column and a timeout.
                Throw New ApplicationException("clsDbSALES.GetDataTable: Error retrieving data from table ""SALES"": " & exp.Message, exp)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Filters the same way as GetDataTableLike and appends strOrderBy as the ORDER BY after the
    ''' WHERE clause. An invalid or Nothing strOrderBy fails before any connection is opened.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtSALES
        Using loTiming As New modPerformance.TraceObject
            Try
                Dim lstrSQL As String
                Dim lspParam As SqlParameter
                Dim llstOrParts As New List(Of String)

                lstrSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"

                'Form clauses for the 'where'.
                For Each lspParam In aspParams
                    If Not lspParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)

                    If TypeOf lspParam.Value Is String Then
                        ' Conditions are written in the order the caller passed the parameters.
                        ' That order changes only the SQL text, not which rows match.
                        llstOrParts.Add("[" & lspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & lspParam.ParameterName)
                    Else
                        llstOrParts.Add("[" & lspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & lspParam.ParameterName)
                    End If

                Next

                'Add the where statement parts to the select statement.
                If (llstOrParts.Count > 0) Then
                    lstrSQL &= " WHERE " & Join(llstOrParts.ToArray, " AND ")
                End If

                ' The sort text goes in as raw SQL, not as a parameter, which is why it must pass
                ' CheckOrderByClause first; for example, "fldSaleDateTime DESC" produces "...
                ' ORDER BY fldSaleDateTime DESC". A rejection raised there is caught below and
                ' wrapped like any other failure.
                lstrSQL &= " ORDER BY " & CheckOrderByClause(strOrderBy)


                Using lconData As New SqlConnection(g_strConnectionString)
                    lconData.Open()

                    'Create the DataAdapter & DataTable.
                    Using lcmdData As New SqlCommand(lstrSQL, lconData)
                        lcmdData.CommandTimeout = 5
                        lcmdData.Parameters.AddRange(aspParams)

                        Using ldaData As SqlDataAdapter = New SqlDataAdapter(lcmdData)
                            GetDataTableLikeSort = New clsDtSALES
                            ldaData.Fill(GetDataTableLikeSort)
                        End Using
                    End Using

                    lconData.Close()
                End Using

            Catch exp2 As Threading.ThreadAbortException
                loTiming.Exception(exp2)
                Throw

            Catch exp As Exception
                loTiming.Exception(exp)
                Throw New ApplicationException("clsDbSALES.GetDataTable: Error retrieving data from table ""SALES"": " & exp.Message, exp)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the SALES rows whose fldSaleID equals the given ID. When nothing matches, the table
    ''' is empty rather than Nothing, because it is created before Fill runs.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal lngfldSaleID As Long) As clsDtSALES
        Using loTiming As New modPerformance.TraceObject
            Try
                Dim lstrSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES] WHERE [fldSaleID] = @fldSaleID"

                Using lconData As New SqlConnection(g_strConnectionString)
                    lconData.Open()

                    'Create the DataAdapter & DataTable.
                    Using lcmdData As New SqlCommand(lstrSQL, lconData)
                        lcmdData.CommandTimeout = 5
                        ' AddWithValue infers the SQL type from the Long argument, which gives
                        ' @fldSaleID a bigint parameter.
                        lcmdData.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

                        Using ldaData As SqlDataAdapter = New SqlDataAdapter(lcmdData)
                            GetDataTable = New clsDtSALES
                            ldaData.Fill(GetDataTable)
                        End Using
                    End Using

                    lconData.Close()
                End Using

            Catch exp2 As Threading.ThreadAbortException
                loTiming.Exception(exp2)
                Throw

            Catch exp As Exception
                loTiming.Exception(exp)
                Throw New ApplicationException("clsDbSALES.GetDataTable: Error retrieving data from table ""SALES"": " & exp.Message, exp)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Looks up rows by fldSaleID, as GetDataTable does, and adds a caller-supplied ORDER BY.
    ''' Because the filter is a single ID, the sort only affects output when several rows share that
    ''' ID.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal lngfldSaleID As Long) As clsDtSALES
        Using loTiming As New modPerformance.TraceObject
            Try
                ' The ORDER BY is validated while this string is built inside the Try, so a
                ' rejected clause is reported to the timing object and rewrapped like a query
                ' failure.
                Dim lstrSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES] WHERE [fldSaleID] = @fldSaleID ORDER BY " & CheckOrderByClause(strOrderBy)

                Using lconData As New SqlConnection(g_strConnectionString)
                    lconData.Open()

                    'Create the DataAdapter & DataTable.
                    Using lcmdData As New SqlCommand(lstrSQL, lconData)
                        lcmdData.CommandTimeout = 5
                        lcmdData.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

                        Using ldaData As SqlDataAdapter = New SqlDataAdapter(lcmdData)
                            GetDataTableSort = New clsDtSALES
                            ldaData.Fill(GetDataTableSort)
                        End Using
                    End Using

                    lconData.Close()
                End Using

            Catch exp2 As Threading.ThreadAbortException
                loTiming.Exception(exp2)
                Throw
            Catch exp As Exception
                loTiming.Exception(exp)
                Throw New ApplicationException("clsDbSALES.GetDataTable: Error retrieving data from table ""SALES"": " & exp.Message, exp)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads the whole SALES table into a new clsDsSALES, with no filter and no ORDER BY, so the
    ''' server decides the row order.
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsSALES
        Using loTiming As New modPerformance.TraceObject
            Try
                Dim lstrSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"

                Using lconData As New SqlConnection(g_strConnectionString)
                    lconData.Open()

                    'Create the DataAdapter & DataSet.
                    Using lcmdData As New SqlCommand(lstrSQL, lconData)
                        ' No parameters are added, because this SQL text has no placeholders.
                        lcmdData.CommandTimeout = 5

                        Using ldaData As SqlDataAdapter = New SqlDataAdapter(lcmdData)
                            GetDataSet = New clsDsSALES
                            ' Fill with a table name puts the rows in the set's table named
                            ' "SALES" and creates that table if the set has none by that name.
                            ' Callers read the rows under that name.
                            ldaData.Fill(GetDataSet, "SALES")
                        End Using
                    End Using

                    lconData.Close()
                End Using

            Catch exp2 As Threading.ThreadAbortException
                loTiming.Exception(exp2)
                Throw

            Catch exp As Exception
                loTiming.Exception(exp)
                Throw New ApplicationException("clsDbSALES.GetDataSet: Error retrieving data from table ""SALES"": " & exp.Message, exp)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads the whole table into a clsDsSALES, ordered by strOrderBy once it passes
    ''' CheckOrderByClause.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsSALES
        Using loTiming As New modPerformance.TraceObject
            Try
                ' The clause is checked during this assignment, before the connection is created,
                ' so a bad clause causes no round trip to the server.
                Dim lstrSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES] ORDER BY " & CheckOrderByClause(strOrderBy)

                Using lconData As New SqlConnection(g_strConnectionString)
                    lconData.Open()

                    'Create the DataAdapter & DataSet.
                    Using lcmdData As New SqlCommand(lstrSQL, lconData)
                        lcmdData.CommandTimeout = 5

                        Using ldaData As SqlDataAdapter = New SqlDataAdapter(lcmdData)
                            GetDataSetSort = New clsDsSALES
                            ldaData.Fill(GetDataSetSort, "SALES")
                        End Using
                    End Using

                    lconData.Close()
                End Using

            Catch exp2 As Threading.ThreadAbortException
                loTiming.Exception(exp2)
                Throw

            Catch exp As Exception
                loTiming.Exception(exp)
                Throw New ApplicationException("clsDbSALES.GetDataSet: Error retrieving data from table ""SALES"": " & exp.Message, exp)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Filters like the Like methods, except that every condition uses =, strings included, so a
    ''' value of "AB1%" matches only that literal text. A call with no arguments binds to the
    ''' parameterless GetDataSet, and a Long argument binds to the ID overload, rather than to this
    ''' one.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsSALES
        Using loTiming As New modPerformance.TraceObject
            Try
                Dim lstrSQL As String
                Dim lspParam As SqlParameter
                Dim llstOrParts As New List(Of String)

                lstrSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"

                'Construct the WHERE part of the SELECT statement.
                For Each lspParam In aspParams
                    If Not lspParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)

                    ' Names map as in the Like methods, so "@fldCustomerID" becomes
                    ' "[fldCustomerID] = @fldCustomerID".
                    llstOrParts.Add("[" & lspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & lspParam.ParameterName)
                Next

                If (llstOrParts.Count > 0) Then
                    lstrSQL &= " WHERE " & Join(llstOrParts.ToArray, " AND ")
                End If

                'Create the DataAdapter & DataSet.
                Using lconData As New SqlConnection(g_strConnectionString)
                    lconData.Open()

                    Using lcmdData As New SqlCommand(lstrSQL, lconData)
                        lcmdData.CommandTimeout = 5

                        ' The parameters are attached only after the SQL text is final. The
                        ' placeholders and the bound names always agree, because each placeholder
                        ' is the parameter's own name.
                        lcmdData.Parameters.AddRange(aspParams)
                        Using ldaData As SqlDataAdapter = New SqlDataAdapter(lcmdData)
                            GetDataSet = New clsDsSALES
                            ldaData.Fill(GetDataSet, "SALES")
                        End Using
                    End Using

                    lconData.Close()
                End Using

            Catch exp2 As Threading.ThreadAbortException
                loTiming.Exception(exp2)
                Throw

            Catch exp As Exception
                loTiming.Exception(exp)
                Throw New ApplicationException("clsDbSALES.GetDataSet: Error retrieving data from table ""SALES"": " & exp.Message, exp)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Applies the same equality filter as the ParamArray GetDataSet, then sorts the result. With
    ''' an empty parameter list, the sort applies to the whole table.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsSALES
        Using loTiming As New modPerformance.TraceObject
            Try
                Dim lstrSQL As String
                Dim lspParam As SqlParameter
                Dim llstOrParts As New List(Of String)

                lstrSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"

                'Construct the where parts of the SELECT statement.
                For Each lspParam In aspParams
                    If Not lspParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)

                    llstOrParts.Add("[" & lspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & lspParam.ParameterName)
                Next

                'Add the where statement parts to the select statement.
                If (llstOrParts.Count > 0) Then
                    ' SQL requires the WHERE text to come before the ORDER BY, which is why the
                    ' ORDER BY is appended after this step.
                    lstrSQL &= " WHERE " & Join(llstOrParts.ToArray, " AND ")
                End If

                'Add the order by statement to the select statement.
                lstrSQL &= " ORDER BY " & CheckOrderByClause(strOrderBy)

                'Create the DataAdapter & DataSet.
                Using lconData As New SqlConnection(g_strConnectionString)
                    lconData.Open()

                    Using lcmdData As New SqlCommand(lstrSQL, lconData)
                        lcmdData.CommandTimeout = 5

                        lcmdData.Parameters.AddRange(aspParams)
                        Using ldaData As SqlDataAdapter = New SqlDataAdapter(lcmdData)
                            GetDataSetSort = New clsDsSALES
                            ldaData.Fill(GetDataSetSort, "SALES")
                        End Using
                    End Using

                    lconData.Close()
                End Using

            Catch exp2 As Threading.ThreadAbortException
                loTiming.Exception(exp2)
                Throw

            Catch exp As Exception
                loTiming.Exception(exp)
                Throw New ApplicationException("clsDbSALES.GetDataSet: Error retrieving data from table ""SALES"": " & exp.Message, exp)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Does for a clsDsSALES what GetDataTableLike does for a table: strings are compared with
    ''' LIKE, other values with =, and the conditions are ANDed. The rows go into the set's "SALES"
    ''' table.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsSALES
        Using loTiming As New modPerformance.TraceObject
            Try
                Dim lstrSQL As String
                Dim lspParam As SqlParameter
                Dim llstOrParts As New List(Of String)

                lstrSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"

                'Construct the where part of the SELECT statement.
                For Each lspParam In aspParams
                    If Not lspParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)

                    ' The string is used as the pattern exactly as given, so "AB%" matches any
                    ' value that starts with AB.
                    If TypeOf lspParam.Value Is String Then
                        llstOrParts.Add("[" & lspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & lspParam.ParameterName)
                    Else
                        llstOrParts.Add("[" & lspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & lspParam.ParameterName)
                    End If

                Next

                'Add the where statement parts to the select statement.
                If (llstOrParts.Count > 0) Then
                    lstrSQL &= " WHERE " & Join(llstOrParts.ToArray, " AND ")
                End If

                'Create the DataAdapter & DataSet.
                Using lconData As New SqlConnection(g_strConnectionString)
                    lconData.Open()

                    Using lcmdData As New SqlCommand(lstrSQL, lconData)
                        lcmdData.CommandTimeout = 5

                        ' The bound values come only from these parameters, and the SQL text holds
                        ' column and parameter names, never values.
                        lcmdData.Parameters.AddRange(aspParams)
                        Using ldaData As SqlDataAdapter = New SqlDataAdapter(lcmdData)
                            GetDataSetLike = New clsDsSALES
                            ldaData.Fill(GetDataSetLike, "SALES")
                        End Using
                    End Using

                    lconData.Close()
                End Using

            Catch exp2 As Threading.ThreadAbortException
                loTiming.Exception(exp2)
                Throw

            Catch exp As Exception
                loTiming.Exception(exp)
                Throw New ApplicationException("clsDbSALES.GetDataSet: Error retrieving data from table ""SALES"": " & exp.Message, exp)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines GetDataSetLike's filtering with a validated ORDER BY, and returns the rows in a
    ''' clsDsSALES.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsSALES
        Using loTiming As New modPerformance.TraceObject
            Try
                Dim lstrSQL As String
                Dim lspParam As SqlParameter
                Dim llstOrParts As New List(Of String)

                lstrSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"

                'Construct the where part of the SELECT statement.
                For Each lspParam In aspParams
                    If Not lspParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)

                    If TypeOf lspParam.Value Is String Then
                        llstOrParts.Add("[" & lspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & lspParam.ParameterName)
                    Else
                        llstOrParts.Add("[" & lspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & lspParam.ParameterName)
                    End If

                Next

                'Add the where statement parts to the select statement.
                If (llstOrParts.Count > 0) Then
                    lstrSQL &= " WHERE " & Join(llstOrParts.ToArray, " AND ")
                End If
                ' The ORDER BY is appended even when no WHERE was added, which gives "... FROM
                ' [SALES] ORDER BY ..." for an empty parameter list.
                lstrSQL &= " ORDER BY " & CheckOrderByClause(strOrderBy)

                'Create the DataAdapter & DataSet.
                Using lconData As New SqlConnection(g_strConnectionString)
                    lconData.Open()

                    Using lcmdData As New SqlCommand(lstrSQL, lconData)
                        lcmdData.CommandTimeout = 5

                        lcmdData.Parameters.AddRange(aspParams)
                        Using ldaData As SqlDataAdapter = New SqlDataAdapter(lcmdData)
                            GetDataSetLikeSort = New clsDsSALES
                            ldaData.Fill(GetDataSetLikeSort, "SALES")
                        End Using
                    End Using

                    lconData.Close()
                End Using

            Catch exp2 As Threading.ThreadAbortException
                loTiming.Exception(exp2)
                Throw

            Catch exp As Exception
                loTiming.Exception(exp)
                Throw New ApplicationException("clsDbSALES.GetDataSet: Error retrieving data from table ""SALES"": " & exp.Message, exp)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads the sale with the given fldSaleID into the "SALES" table of a new clsDsSALES. When
    ''' nothing matches, that table holds no rows.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal lngfldSaleID As Long) As clsDsSALES
        Using loTiming As New modPerformance.TraceObject
            Try
                Dim lstrSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES] WHERE [fldSaleID] = @fldSaleID"

                Using lconData As New SqlConnection(g_strConnectionString)
                    lconData.Open()

                    'Create the DataAdapter & DataSet.
                    Using lcmdData As New SqlCommand(lstrSQL, lconData)
                        lcmdData.CommandTimeout = 5
                        ' The ID is bound as a parameter rather than concatenated, so its value
                        ' never appears in the SQL text.
                        lcmdData.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

                        Using ldaData As SqlDataAdapter = New SqlDataAdapter(lcmdData)
                            GetDataSet = New clsDsSALES
                            ldaData.Fill(GetDataSet, "SALES")
                        End Using
                    End Using

                    lconData.Close()
                End Using

            Catch exp2 As Threading.ThreadAbortException
                loTiming.Exception(exp2)
                Throw

            Catch exp As Exception
                loTiming.Exception(exp)
                Throw New ApplicationException("clsDbSALES.GetDataSet: Error retrieving data from table ""SALES"": " & exp.Message, exp)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Looks up rows by ID into a clsDsSALES, sorted by a clause that must pass CheckOrderByClause
    ''' while the SQL string is being built.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal lngfldSaleID As Long) As clsDsSALES
        Using loTiming As New modPerformance.TraceObject
            Try
                Dim lstrSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES] WHERE [fldSaleID] = @fldSaleID ORDER BY " & CheckOrderByClause(strOrderBy)

                Using lconData As New SqlConnection(g_strConnectionString)
                    lconData.Open()

                    'Create the DataAdapter & DataSet.
                    Using lcmdData As New SqlCommand(lstrSQL, lconData)
                        lcmdData.CommandTimeout = 5
                        ' This name must match the @fldSaleID placeholder in the text exactly, or
                        ' the server reports an undeclared variable.
                        lcmdData.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

                        Using ldaData As SqlDataAdapter = New SqlDataAdapter(lcmdData)
                            GetDataSetSort = New clsDsSALES
                            ldaData.Fill(GetDataSetSort, "SALES")
                        End Using
                    End Using

                    lconData.Close()
                End Using

            Catch exp2 As Threading.ThreadAbortException
                loTiming.Exception(exp2)
                Throw

            Catch exp As Exception
                loTiming.Exception(exp)
                Throw New ApplicationException("clsDbSALES.GetDataSet: Error retrieving data from table ""SALES"": " & exp.Message, exp)
            End Try
        End Using
    End Function

#End Region

End Class
