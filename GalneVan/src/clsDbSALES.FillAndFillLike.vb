' Loads rows from the SALES table into a DataTable named "SALES" in a DataSet the caller supplies.
' Each overload builds a SELECT over the same 19 columns and may add one of three things: a WHERE
' clause built from parameter names, a filter on fldSaleID, or an ORDER BY clause from the caller.
' It then runs the query through a SqlDataAdapter with a five-second command timeout. Overloads
' without a connection argument open their own connection from g_strConnectionString; the rest use
' the caller's connection. Every overload reports exceptions to a TraceObject and rethrows them
' wrapped in an ApplicationException, except thread aborts, which pass through unchanged.
Imports System.Data
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSALES

#Region "Fill Method"
  ''' <summary>
  ''' Fills a DataSet with records from the SALES table
  ''' </summary>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
    ' Loads every SALES row with no filter. The TraceObject lives for the whole call, catch blocks
    ' included, so it can still be handed the exception before End Using disposes it.
    Using objPerformance As New TraceObject()
      Try
        Dim strSQL As String
        ' The adapter uses this column order when it creates a new SALES DataTable. Every overload
        ' in this file selects the same list, so repeated fills into one DataSet line up on the
        ' same columns.
        strSQL = "SELECT " & _
          "[fldSaleID], " & _
          "[fldSaleDateTime], " & _
          "[fldOperatorCode], " & _
          "[fldCustomerID], " & _
          "[fldSaleMoneyReceived], " & _
          "[fldDiscountResonID], " & _
          "[fldDiscountTypeID], " & _
          "[fldSaleDiscount], " & _
          "[fldSaleInvoiceNumber], " & _
          "[fldSaleMarkDown], " & _
          "[fldSaleComputerName], " & _
          "[fldSaledHold], " & _
          "[fldSaleHoldComment], " & _
          "[fldSalesShiftID], " & _
          "[fldSaleGrandTotalEx], " & _
          "[fldSalePostcode], " & _
          "[fldSaleComplete], " & _
          "[fldSaleInTender], " & _
          "[fldSaleTaxTotal]" & _
        " FROM " & _
          "[SALES]"

        ' Each call gets its own connection. End Using disposes it even when the query throws, so
        ' no connection stays open after an error.
        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
            ' CommandTimeout is in seconds. A query that runs longer than 5 seconds fails with a
            ' SqlException, which the general catch below wraps.
            scCommand.CommandTimeout = 5
            Using sdaAdapter As New SqlDataAdapter(scCommand)
              ' Fill creates the SALES DataTable if the DataSet lacks it; otherwise it adds rows
              ' to the existing table. If that table has a primary key, incoming rows with a
              ' matching key update the existing rows. Nothing is cleared first, so two calls into
              ' a table without a key give every row twice.
              sdaAdapter.Fill(dsDataSet, "SALES")
            End Using
          End Using

          ' Close Connection
          scConnection.Close()
        End Using

      Catch ex As System.Threading.ThreadAbortException
        ' This catch must stay ahead of the general one. A thread abort is reported and then
        ' rethrown unchanged by Throw, which keeps its type and stack trace instead of wrapping
        ' it.
        objPerformance.Exception(ex)
        Throw

      Catch ex As Exception
        ' Any other failure is reported, whether it comes from opening the connection, a timeout
        ' or a SQL error. It is then replaced by an ApplicationException whose message starts with
        ' a fixed prefix and includes the original text; the original exception stays as
        ' InnerException.
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbSALES.Fill: Error retrieving data from table ""SALES"": " & _
          ex.Message, ex)
      End Try
    End Using
  End Sub
  ''' <summary>
  ''' Fills a DataSet with records from the SALES table
  ''' </summary>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
    ' Same as the unfiltered Fill, but sorted. strOrderBy goes into the SQL text verbatim, not as
    ' a parameter, so it must be a valid ORDER BY list such as "[fldSaleDateTime] DESC,
    ' [fldSaleID]". An empty string leaves a bare ORDER BY, which the server rejects.
    Using objPerformance As New TraceObject()
      Try
        Dim strSQL As String
        strSQL = "SELECT " & _
          "[fldSaleID], " & _
          "[fldSaleDateTime], " & _
          "[fldOperatorCode], " & _
          "[fldCustomerID], " & _
          "[fldSaleMoneyReceived], " & _
          "[fldDiscountResonID], " & _
          "[fldDiscountTypeID], " & _
          "[fldSaleDiscount], " & _
          "[fldSaleInvoiceNumber], " & _
          "[fldSaleMarkDown], " & _
          "[fldSaleComputerName], " & _
          "[fldSaledHold], " & _
          "[fldSaleHoldComment], " & _
          "[fldSalesShiftID], " & _
          "[fldSaleGrandTotalEx], " & _
          "[fldSalePostcode], " & _
          "[fldSaleComplete], " & _
          "[fldSaleInTender], " & _
          "[fldSaleTaxTotal]" & _
        " FROM " & _
          "[SALES]" & _
        " ORDER BY " & strOrderBy

        ' Connection lifetime, timeout and fill behaviour are the same as in the unfiltered Fill.
        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
            scCommand.CommandTimeout = 5
            Using sdaAdapter As New SqlDataAdapter(scCommand)
              sdaAdapter.Fill(dsDataSet, "SALES")
            End Using
          End Using

          ' Close Connection
          scConnection.Close()
        End Using

      Catch ex As System.Threading.ThreadAbortException
        ' Thread aborts skip the wrapping, as in Fill.
        objPerformance.Exception(ex)
        Throw

      Catch ex As Exception
        ' The original exception stays available as InnerException.
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbSALES.Fill: Error retrieving data from table ""SALES"": " & _
          ex.Message, ex)
      End Try
    End Using
  End Sub
#End Region

#Region "Fill By SqlParameters Method"
  ''' <summary>
  ''' Fills a DataSet with records from the SALES table; supports Params
  ''' </summary>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
    ' Equality filter. Each parameter name doubles as a column name, so a parameter named
    ' "@fldCustomerID" filters on [fldCustomerID]. The clauses are joined with AND, so a row must
    ' satisfy all of them. With no parameters the query is the same as the unfiltered SELECT.
    Using objPerformance As New TraceObject()
      Try
        Dim strSQL As String
        Dim spParam As SqlParameter
        ' Holds one "[column] = @name" fragment per parameter, in argument order.
        Dim lstWhere As New List(Of String)
        strSQL = "SELECT " & _
          "[fldSaleID], " & _
          "[fldSaleDateTime], " & _
          "[fldOperatorCode], " & _
          "[fldCustomerID], " & _
          "[fldSaleMoneyReceived], " & _
          "[fldDiscountResonID], " & _
          "[fldDiscountTypeID], " & _
          "[fldSaleDiscount], " & _
          "[fldSaleInvoiceNumber], " & _
          "[fldSaleMarkDown], " & _
          "[fldSaleComputerName], " & _
          "[fldSaledHold], " & _
          "[fldSaleHoldComment], " & _
          "[fldSalesShiftID], " & _
          "[fldSaleGrandTotalEx], " & _
          "[fldSalePostcode], " & _
          "[fldSaleComplete], " & _
          "[fldSaleInTender], " & _
          "[fldSaleTaxTotal]" & _
        " FROM " & _
          "[SALES]"
        ' append WHERE clause to SQL, as required
        For Each spParam In aspParams
          ' The name check throws inside the Try, so the general catch below wraps it again. The
          ' caller sees the "clsDbSALES.Fill: Error retrieving data" prefix in front of this
          ' message. No command has been created yet when this check fails.
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
          Else
            ' Trim strips "@" from both ends, so "@fldSaleComplete" becomes "[fldSaleComplete] =
            ' @fldSaleComplete". Only the name enters the SQL text, never the value. The name
            ' without "@" must match a SALES column exactly, or the server reports an invalid
            ' column.
            lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " + spParam.ParameterName)
          End If
        Next spParam
        If lstWhere.Count > 0 Then
          ' Join puts " AND " between the fragments. For example, @fldOperatorCode and
          ' @fldSaleComplete give " WHERE [fldOperatorCode] = @fldOperatorCode AND
          ' [fldSaleComplete] = @fldSaleComplete". With no fragments the WHERE keyword is left
          ' out, because a bare WHERE is invalid SQL.
          strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
        End If

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
            scCommand.CommandTimeout = 5
            ' The same parameter objects go onto the command, so each placeholder written above
            ' finds its value by name. Two parameters with the same name give two identical
            ' clauses and two same-named parameters, which the server rejects.
            scCommand.Parameters.AddRange(aspParams)
            Using sdaAdapter As New SqlDataAdapter(scCommand)
              ' Only rows that match every clause are added to the SALES table, with the same
              ' merge rules as in Fill.
              sdaAdapter.Fill(dsDataSet, "SALES")
            End Using
          End Using

          ' Close Connection
          scConnection.Close()
        End Using

      Catch ex As System.Threading.ThreadAbortException
        objPerformance.Exception(ex)
        Throw

      Catch ex As Exception
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbSALES.Fill: Error retrieving data from table ""SALES"": " & _
          ex.Message, ex)
      End Try
    End Using
  End Sub
  ''' <summary>
  ''' Fills a DataSet with records from the SALES table; supports Params and Sorted
  ''' </summary>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
    ' Equality filter plus sort. The WHERE clause is built exactly as in the parameter Fill, then
    ' strOrderBy is appended as raw text.
    Using objPerformance As New TraceObject()
      Try
        Dim strSQL As String
        Dim spParam As SqlParameter
        Dim lstWhere As New List(Of String)
        strSQL = "SELECT " & _
          "[fldSaleID], " & _
          "[fldSaleDateTime], " & _
          "[fldOperatorCode], " & _
          "[fldCustomerID], " & _
          "[fldSaleMoneyReceived], " & _
          "[fldDiscountResonID], " & _
          "[fldDiscountTypeID], " & _
          "[fldSaleDiscount], " & _
          "[fldSaleInvoiceNumber], " & _
          "[fldSaleMarkDown], " & _
          "[fldSaleComputerName], " & _
          "[fldSaledHold], " & _
          "[fldSaleHoldComment], " & _
          "[fldSalesShiftID], " & _
          "[fldSaleGrandTotalEx], " & _
          "[fldSalePostcode], " & _
          "[fldSaleComplete], " & _
          "[fldSaleInTender], " & _
          "[fldSaleTaxTotal]" & _
        " FROM " & _
          "[SALES]"
        ' append WHERE clause to SQL, as required
        For Each spParam In aspParams
          ' A missing "@" fails here and is wrapped by the general catch, as in the parameter
          ' Fill.
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
          Else
            lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " + spParam.ParameterName)
          End If
        Next spParam
        If lstWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
        End If
        ' ORDER BY must follow WHERE in the statement, so it is appended only after the optional
        ' filter. For example, @fldSalesShiftID with "[fldSaleDateTime]" gives "... WHERE
        ' [fldSalesShiftID] = @fldSalesShiftID ORDER BY [fldSaleDateTime]".
        strSQL &= " ORDER BY " & strOrderBy

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
            scCommand.CommandTimeout = 5
            ' The parameters are added once the text is final. SqlCommand matches them by name,
            ' not by position, so the order of the arguments does not affect binding.
            scCommand.Parameters.AddRange(aspParams)
            Using sdaAdapter As New SqlDataAdapter(scCommand)
              ' Sorting is done by the server, so the rows reach the DataTable in that order.
              sdaAdapter.Fill(dsDataSet, "SALES")
            End Using
          End Using

          ' Close Connection
          scConnection.Close()
        End Using

      Catch ex As System.Threading.ThreadAbortException
        objPerformance.Exception(ex)
        Throw

      Catch ex As Exception
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbSALES.Fill: Error retrieving data from table ""SALES"": " & _
          ex.Message, ex)
      End Try
    End Using
  End Sub
  ''' <summary>
  ''' Fills a DataSet with records from the SALES table; supports Like Params
  ''' </summary>
  Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
    ' Pattern filter. Works like the parameter Fill, except that parameters holding strings are
    ' compared with LIKE, so callers can pass SQL wildcards.
    Using objPerformance As New TraceObject()
      Try
        Dim strSQL As String
        Dim spParam As SqlParameter
        Dim lstWhere As New List(Of String)
        strSQL = "SELECT " & _
          "[fldSaleID], " & _
          "[fldSaleDateTime], " & _
          "[fldOperatorCode], " & _
          "[fldCustomerID], " & _
          "[fldSaleMoneyReceived], " & _
          "[fldDiscountResonID], " & _
          "[fldDiscountTypeID], " & _
          "[fldSaleDiscount], " & _
          "[fldSaleInvoiceNumber], " & _
          "[fldSaleMarkDown], " & _
          "[fldSaleComputerName], " & _
          "[fldSaledHold], " & _
          "[fldSaleHoldComment], " & _
          "[fldSalesShiftID], " & _
          "[fldSaleGrandTotalEx], " & _
          "[fldSalePostcode], " & _
          "[fldSaleComplete], " & _
          "[fldSaleInTender], " & _
          "[fldSaleTaxTotal]" & _
        " FROM " & _
          "[SALES]"
        ' append WHERE clause to SQL, as required
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
          Else
            ' The operator depends on the runtime type of Value. A String such as "%Smith%" on
            ' @fldSaleHoldComment gives "[fldSaleHoldComment] LIKE @fldSaleHoldComment", which
            ' matches any comment that contains Smith. A string without % or _ acts much like
            ' equality. The value is passed unchanged, so wildcard characters that are meant
            ' literally must be escaped by the caller.
            If TypeOf spParam.Value Is String Then
              lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " + spParam.ParameterName)
            Else
              ' Values that are not strings, such as numbers, dates and Booleans, use equality.
              ' DBNull.Value also ends up here, and under SQL Server's default ANSI_NULLS setting
              ' "= NULL" matches no rows.
              lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " + spParam.ParameterName)
            End If
          End If
        Next spParam
        If lstWhere.Count > 0 Then
          ' The fragments are joined with AND as before, so operators can be mixed:
          ' "[fldSalePostcode] LIKE @fldSalePostcode AND [fldSaleComplete] = @fldSaleComplete".
          strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
        End If

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
            scCommand.CommandTimeout = 5
            ' Patterns travel as typed parameter data. Only the choice of operator was written
            ' into the text above.
            scCommand.Parameters.AddRange(aspParams)
            Using sdaAdapter As New SqlDataAdapter(scCommand)
              sdaAdapter.Fill(dsDataSet, "SALES")
            End Using
          End Using

          ' Close Connection
          scConnection.Close()
        End Using

      Catch ex As System.Threading.ThreadAbortException
        ' Thread aborts are rethrown unchanged.
        objPerformance.Exception(ex)
        Throw

      Catch ex As Exception
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbSALES.Fill: Error retrieving data from table ""SALES"": " & _
          ex.Message, ex)
      End Try
    End Using
  End Sub
  ''' <summary>
  ''' Fills a DataSet with records from the SALES table; supports Like Params and Sorted
  ''' </summary>
  Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
    ' Pattern filter plus sort: the LIKE and equality clauses of FillLike, followed by the raw
    ' strOrderBy text.
    Using objPerformance As New TraceObject()
      Try
        Dim strSQL As String
        Dim spParam As SqlParameter
        Dim lstWhere As New List(Of String)
        strSQL = "SELECT " & _
          "[fldSaleID], " & _
          "[fldSaleDateTime], " & _
          "[fldOperatorCode], " & _
          "[fldCustomerID], " & _
          "[fldSaleMoneyReceived], " & _
          "[fldDiscountResonID], " & _
          "[fldDiscountTypeID], " & _
          "[fldSaleDiscount], " & _
          "[fldSaleInvoiceNumber], " & _
          "[fldSaleMarkDown], " & _
          "[fldSaleComputerName], " & _
          "[fldSaledHold], " & _
          "[fldSaleHoldComment], " & _
          "[fldSalesShiftID], " & _
          "[fldSaleGrandTotalEx], " & _
          "[fldSalePostcode], " & _
          "[fldSaleComplete], " & _
          "[fldSaleInTender], " & _
          "[fldSaleTaxTotal]" & _
        " FROM " & _
          "[SALES]"
        ' append WHERE clause to SQL, as required
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
          Else
            ' Same runtime type test as in FillLike: a String value selects LIKE, anything else
            ' selects equality.
            If TypeOf spParam.Value Is String Then
              lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " + spParam.ParameterName)
            Else
              lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " + spParam.ParameterName)
            End If
          End If
        Next spParam
        If lstWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
        End If
        ' Appended last, after any WHERE clause. strOrderBy must be valid ORDER BY text and must
        ' not be empty.
        strSQL &= " ORDER BY " & strOrderBy

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
            scCommand.CommandTimeout = 5
            ' Values are bound by name to the placeholders built in the loop.
            scCommand.Parameters.AddRange(aspParams)
            Using sdaAdapter As New SqlDataAdapter(scCommand)
              sdaAdapter.Fill(dsDataSet, "SALES")
            End Using
          End Using

          ' Close Connection
          scConnection.Close()
        End Using

      Catch ex As System.Threading.ThreadAbortException
        ' Thread aborts bypass the wrapping here too.
        objPerformance.Exception(ex)
        Throw

      Catch ex As Exception
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbSALES.Fill: Error retrieving data from table ""SALES"": " & _
          ex.Message, ex)
      End Try
    End Using
  End Sub
#End Region

#Region "Fill PrimaryKey Method"
  ''' <summary>
  ''' Fills a DataSet with a single records from the SALES table, by a PrimaryKey
  ''' </summary>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal lngfldSaleID As Long)
    ' Key lookup. Filters on fldSaleID only, and the value is sent as a parameter rather than
    ' written into the text.
    Using objPerformance As New TraceObject()
      Try
        Dim strSQL As String
        strSQL = "SELECT " & _
          "[fldSaleID], " & _
          "[fldSaleDateTime], " & _
          "[fldOperatorCode], " & _
          "[fldCustomerID], " & _
          "[fldSaleMoneyReceived], " & _
          "[fldDiscountResonID], " & _
          "[fldDiscountTypeID], " & _
          "[fldSaleDiscount], " & _
          "[fldSaleInvoiceNumber], " & _
          "[fldSaleMarkDown], " & _
          "[fldSaleComputerName], " & _
          "[fldSaledHold], " & _
          "[fldSaleHoldComment], " & _
          "[fldSalesShiftID], " & _
          "[fldSaleGrandTotalEx], " & _
          "[fldSalePostcode], " & _
          "[fldSaleComplete], " & _
          "[fldSaleInTender], " & _
          "[fldSaleTaxTotal]" & _
        " FROM " & _
          "[SALES]" & _
        " WHERE " & _
          "[fldSaleID] = @fldSaleID"

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
            scCommand.CommandTimeout = 5
            ' AddWithValue infers the SQL type bigint from the .NET Long. The name must match the
            ' @fldSaleID placeholder in the text. An ID with no matching row adds no rows and
            ' raises no error.
            scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
            Using sdaAdapter As New SqlDataAdapter(scCommand)
              ' If the DataTable already holds this sale and has a primary key, the row is
              ' refreshed in place. Without a key, a second copy is added.
              sdaAdapter.Fill(dsDataSet, "SALES")
            End Using
          End Using

          ' Close Connection
          scConnection.Close()
        End Using

      Catch ex As System.Threading.ThreadAbortException
        ' Reported and rethrown unchanged, as in the other overloads.
        objPerformance.Exception(ex)
        Throw

      Catch ex As Exception
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbSALES.Fill: Error retrieving data from table ""SALES"": " & _
          ex.Message, ex)
      End Try
    End Using
  End Sub
  ''' <summary>
  ''' Fills a DataSet with a single records from the SALES table, by a PrimaryKey and Sorted
  ''' </summary>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal lngfldSaleID As Long)
    ' Key lookup with a sort clause after the WHERE. strOrderBy is again inserted as raw SQL text
    ' and must not be empty.
    Using objPerformance As New TraceObject()
      Try
        Dim strSQL As String
        strSQL = "SELECT " & _
          "[fldSaleID], " & _
          "[fldSaleDateTime], " & _
          "[fldOperatorCode], " & _
          "[fldCustomerID], " & _
          "[fldSaleMoneyReceived], " & _
          "[fldDiscountResonID], " & _
          "[fldDiscountTypeID], " & _
          "[fldSaleDiscount], " & _
          "[fldSaleInvoiceNumber], " & _
          "[fldSaleMarkDown], " & _
          "[fldSaleComputerName], " & _
          "[fldSaledHold], " & _
          "[fldSaleHoldComment], " & _
          "[fldSalesShiftID], " & _
          "[fldSaleGrandTotalEx], " & _
          "[fldSalePostcode], " & _
          "[fldSaleComplete], " & _
          "[fldSaleInTender], " & _
          "[fldSaleTaxTotal]" & _
        " FROM " & _
          "[SALES]" & _
        " WHERE " & _
          "[fldSaleID] = @fldSaleID" & _
        " ORDER BY " & strOrderBy

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
            scCommand.CommandTimeout = 5
            ' Bound the same way as in the key Fill above: a bigint parameter matched by the name
            ' @fldSaleID.
            scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
            Using sdaAdapter As New SqlDataAdapter(scCommand)
              sdaAdapter.Fill(dsDataSet, "SALES")
            End Using
          End Using

          ' Close Connection
          scConnection.Close()
        End Using

      Catch ex As System.Threading.ThreadAbortException
        ' Thread aborts keep their type.
        objPerformance.Exception(ex)
        Throw

      Catch ex As Exception
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbSALES.Fill: Error retrieving data from table ""SALES"": " & _
          ex.Message, ex)
      End Try
    End Using
  End Sub
#End Region

#Region "Fill By SqlConnection Method"
  ''' <summary>
  ''' Fills a DataSet with records from the SALES table; supports an existing SqlConnection
  ''' </summary>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
    ' Unfiltered load over a connection the caller owns. This method never opens, closes or
    ' disposes it, so the caller controls its lifetime. The connection's own connection string
    ' applies, not g_strConnectionString.
    Using objPerformance As New TraceObject()
      Try
        Dim strSQL As String
        strSQL = "SELECT " & _
          "[fldSaleID], " & _
          "[fldSaleDateTime], " & _
          "[fldOperatorCode], " & _
          "[fldCustomerID], " & _
          "[fldSaleMoneyReceived], " & _
          "[fldDiscountResonID], " & _
          "[fldDiscountTypeID], " & _
          "[fldSaleDiscount], " & _
          "[fldSaleInvoiceNumber], " & _
          "[fldSaleMarkDown], " & _
          "[fldSaleComputerName], " & _
          "[fldSaledHold], " & _
          "[fldSaleHoldComment], " & _
          "[fldSalesShiftID], " & _
          "[fldSaleGrandTotalEx], " & _
          "[fldSalePostcode], " & _
          "[fldSaleComplete], " & _
          "[fldSaleInTender], " & _
          "[fldSaleTaxTotal]" & _
        " FROM " & _
          "[SALES]"

        ' Only the command and the adapter are disposed here. SqlDataAdapter.Fill opens a closed
        ' connection and closes it again afterwards, but leaves an already open connection open.
        ' Callers can therefore run several fills on one open connection.
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
          ' Same 5-second limit per command as the overloads that open their own connection.
          scCommand.CommandTimeout = 5
          Using sdaAdapter As New SqlDataAdapter(scCommand)
            sdaAdapter.Fill(dsDataSet, "SALES")
          End Using
        End Using

      Catch ex As System.Threading.ThreadAbortException
        ' Handled like the overloads that open their own connection; the caller's connection is
        ' not disposed here.
        objPerformance.Exception(ex)
        Throw

      Catch ex As Exception
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbSALES.Fill: Error retrieving data from table ""SALES"": " & _
          ex.Message, ex)
      End Try
    End Using
  End Sub
  ''' <summary>
  ''' Fills a DataSet with records from the SALES table; supports an existing SqlConnection and Sorted
  ''' </summary>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
    ' Sorted, unfiltered load over the caller's connection. strOrderBy is placed after FROM
    ' [SALES] as raw text.
    Using objPerformance As New TraceObject()
      Try
        Dim strSQL As String
        strSQL = "SELECT " & _
          "[fldSaleID], " & _
          "[fldSaleDateTime], " & _
          "[fldOperatorCode], " & _
          "[fldCustomerID], " & _
          "[fldSaleMoneyReceived], " & _
          "[fldDiscountResonID], " & _
          "[fldDiscountTypeID], " & _
          "[fldSaleDiscount], " & _
          "[fldSaleInvoiceNumber], " & _
          "[fldSaleMarkDown], " & _
          "[fldSaleComputerName], " & _
          "[fldSaledHold], " & _
          "[fldSaleHoldComment], " & _
          "[fldSalesShiftID], " & _
          "[fldSaleGrandTotalEx], " & _
          "[fldSalePostcode], " & _
          "[fldSaleComplete], " & _
          "[fldSaleInTender], " & _
          "[fldSaleTaxTotal]" & _
        " FROM " & _
          "[SALES]" & _
        " ORDER BY " & strOrderBy

        ' No Using around the connection, because it belongs to the caller.
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 5
          Using sdaAdapter As New SqlDataAdapter(scCommand)
            sdaAdapter.Fill(dsDataSet, "SALES")
          End Using
        End Using

      Catch ex As System.Threading.ThreadAbortException
        ' Thread aborts pass straight through.
        objPerformance.Exception(ex)
        Throw

      Catch ex As Exception
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbSALES.Fill: Error retrieving data from table ""SALES"": " & _
          ex.Message, ex)
      End Try
    End Using
  End Sub
  ''' <summary>
  ''' Fills a DataSet with records from the SALES table; supports an existing SqlConnection and Params
  ''' </summary>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
    ' Equality-filtered load over the caller's connection. The WHERE clause is built as in the
    ' parameter Fill.
    Using objPerformance As New TraceObject()
      Try
        Dim strSQL As String
        Dim spParam As SqlParameter
        Dim lstWhere As New List(Of String)
        strSQL = "SELECT " & _
          "[fldSaleID], " & _
          "[fldSaleDateTime], " & _
          "[fldOperatorCode], " & _
          "[fldCustomerID], " & _
          "[fldSaleMoneyReceived], " & _
          "[fldDiscountResonID], " & _
          "[fldDiscountTypeID], " & _
          "[fldSaleDiscount], " & _
          "[fldSaleInvoiceNumber], " & _
          "[fldSaleMarkDown], " & _
          "[fldSaleComputerName], " & _
          "[fldSaledHold], " & _
          "[fldSaleHoldComment], " & _
          "[fldSalesShiftID], " & _
          "[fldSaleGrandTotalEx], " & _
          "[fldSalePostcode], " & _
          "[fldSaleComplete], " & _
          "[fldSaleInTender], " & _
          "[fldSaleTaxTotal]" & _
        " FROM " & _
          "[SALES]"
        ' append WHERE clause to SQL, as required
        For Each spParam In aspParams
          ' A bad name throws before any command is created, so in that case the caller's
          ' connection is never used.
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
          Else
            ' For example, @fldDiscountTypeID becomes "[fldDiscountTypeID] = @fldDiscountTypeID".
            lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " + spParam.ParameterName)
          End If
        Next spParam
        If lstWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
        End If

        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 5
          ' Attaching the parameters ties them to this command, and values are bound by name.
          scCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlDataAdapter(scCommand)
            ' How the adapter opens and closes the connection is described in the connection Fill
            ' above.
            sdaAdapter.Fill(dsDataSet, "SALES")
          End Using
        End Using

      Catch ex As System.Threading.ThreadAbortException
        objPerformance.Exception(ex)
        Throw

      Catch ex As Exception
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbSALES.Fill: Error retrieving data from table ""SALES"": " & _
          ex.Message, ex)
      End Try
    End Using
  End Sub
  ''' <summary>
  ''' Fills a DataSet with records from the SALES table; supports an existing SqlConnection and Params and Sorted
  ''' </summary>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
    ' Combines the equality filter, the sort and the caller's connection. The text is always
    ' SELECT, then the optional WHERE, then ORDER BY, in that order.
    Using objPerformance As New TraceObject()
      Try
        Dim strSQL As String
        Dim spParam As SqlParameter
        Dim lstWhere As New List(Of String)
        strSQL = "SELECT " & _
          "[fldSaleID], " & _
          "[fldSaleDateTime], " & _
          "[fldOperatorCode], " & _
          "[fldCustomerID], " & _
          "[fldSaleMoneyReceived], " & _
          "[fldDiscountResonID], " & _
          "[fldDiscountTypeID], " & _
          "[fldSaleDiscount], " & _
          "[fldSaleInvoiceNumber], " & _
          "[fldSaleMarkDown], " & _
          "[fldSaleComputerName], " & _
          "[fldSaledHold], " & _
          "[fldSaleHoldComment], " & _
          "[fldSalesShiftID], " & _
          "[fldSaleGrandTotalEx], " & _
          "[fldSalePostcode], " & _
          "[fldSaleComplete], " & _
          "[fldSaleInTender], " & _
          "[fldSaleTaxTotal]" & _
        " FROM " & _
          "[SALES]"
        ' append WHERE clause to SQL, as required
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
          Else
            lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " + spParam.ParameterName)
          End If
        Next spParam
        If lstWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
        End If
        ' For example, no parameters with "[fldSaleID] DESC" give "... FROM [SALES] ORDER BY
        ' [fldSaleID] DESC", with no WHERE in between.
        strSQL &= " ORDER BY " & strOrderBy

        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 5
          ' Parameters are added after the text is final; binding by name ignores their order.
          scCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlDataAdapter(scCommand)
            sdaAdapter.Fill(dsDataSet, "SALES")
          End Using
        End Using

      Catch ex As System.Threading.ThreadAbortException
        ' Thread aborts keep their type and stack trace.
        objPerformance.Exception(ex)
        Throw

      Catch ex As Exception
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbSALES.Fill: Error retrieving data from table ""SALES"": " & _
          ex.Message, ex)
      End Try
    End Using
  End Sub
  ''' <summary>
  ''' Fills a DataSet with records from the SALES table; supports an existing SqlConnection and Like Params
  ''' </summary>
  Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
    ' Pattern filter over the caller's connection. Each parameter gets the same choice of operator
    ' as in FillLike.
    Using objPerformance As New TraceObject()
      Try
        Dim strSQL As String
        Dim spParam As SqlParameter
        Dim lstWhere As New List(Of String)
        strSQL = "SELECT " & _
          "[fldSaleID], " & _
          "[fldSaleDateTime], " & _
          "[fldOperatorCode], " & _
          "[fldCustomerID], " & _
          "[fldSaleMoneyReceived], " & _
          "[fldDiscountResonID], " & _
          "[fldDiscountTypeID], " & _
          "[fldSaleDiscount], " & _
          "[fldSaleInvoiceNumber], " & _
          "[fldSaleMarkDown], " & _
          "[fldSaleComputerName], " & _
          "[fldSaledHold], " & _
          "[fldSaleHoldComment], " & _
          "[fldSalesShiftID], " & _
          "[fldSaleGrandTotalEx], " & _
          "[fldSalePostcode], " & _
          "[fldSaleComplete], " & _
          "[fldSaleInTender], " & _
          "[fldSaleTaxTotal]" & _
        " FROM " & _
          "[SALES]"
        ' append WHERE clause to SQL, as required
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
          Else
            ' String values select LIKE. For example, "AB1%" on @fldSalePostcode matches postcodes
            ' that start with AB1.
            If TypeOf spParam.Value Is String Then
              lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " + spParam.ParameterName)
            Else
              ' Everything else, DBNull.Value included, uses equality.
              lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " + spParam.ParameterName)
            End If
          End If
        Next spParam
        If lstWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
        End If

        ' The caller's connection is used as it is. The adapter opens it only if it is closed, as
        ' described for the connection Fill.
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 5
          scCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlDataAdapter(scCommand)
            ' Rows are added or merged into the SALES table under the same rules as every other
            ' overload.
            sdaAdapter.Fill(dsDataSet, "SALES")
          End Using
        End Using

      Catch ex As System.Threading.ThreadAbortException
        objPerformance.Exception(ex)
        Throw

      Catch ex As Exception
        ' Wrapped with the original kept as InnerException, as in every overload in this file.
        objPerformance.Exception(ex)
        Throw New ApplicationException("clsDbSALES.Fill: Error retrieving data from table ""SALES"": " & _
          ex.Message, ex)
      End Try
    End Using
  End Sub
#End Region

End Class
