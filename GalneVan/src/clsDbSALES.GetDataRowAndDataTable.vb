' Reads rows of the SALES table into typed containers: a clsDsSALES data set, a clsDtSALES table
' or a single clsDrSALES row. Every query starts from the same fixed column list. Most methods
' then add a WHERE clause built from the caller's SqlParameter names, using equality or, in the
' Like variants, LIKE for string values. The Sort variants append an ORDER BY that ValidateOrderBy
' checks first. Each query runs through a SqlDataAdapter with a five-second timeout. Failures are
' traced and rethrown as ApplicationException, except ThreadAbortException, which passes through
' unwrapped; the row methods return Nothing when nothing matches.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Threading

Partial Public NotInheritable Class clsDbSALES

  '=========================================================================================================
  ' Returns a list of records from the SALES table.
  '=========================================================================================================
  Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsSALES
    ' The trace object encloses the whole body, so it is disposed only after the return value is
    ' produced or an exception has left the method.
    Using otTrace As New TraceObject
      Dim dsSalesAll As clsDsSALES = Nothing
      ' Holds one condition per parameter, in the caller's order; the conditions are joined with
      ' AND below.
      Dim asColumns As New List(Of String)
      ' This column list is repeated verbatim in every method of this file, so a column change
      ' must be made in each of them and must match the typed table's columns.
      Dim sSQL As String = "" _
                         & "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"
      Try
        ' The column tested is taken from the parameter's own name, so callers must name each
        ' parameter after a real SALES column, prefixed with '@'.
        For Each spParam As SqlParameter In aspParams
          ' This exception is raised inside the Try, so the generic handler below catches it and
          ' the caller receives it wrapped with the "Error retrieving data" prefix.
          If (Not spParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
          ' String values get LIKE and every other value gets equality; a DBNull.Value parameter
          ' therefore produces "= @name", which under standard SQL null rules matches no NULL
          ' column.
          If (TypeOf spParam.Value Is String) Then
            ' For example, "@fldSalePostcode" with value "AB1%" becomes "[fldSalePostcode] LIKE
            ' @fldSalePostcode"; any % or _ wildcards must already be inside the value.
            asColumns.Add("[" + spParam.ParameterName.Trim("@"c) + "] LIKE " + spParam.ParameterName)
          Else
            ' Trim removes '@' from both ends of the name, so "@fldCustomerID" becomes
            ' "[fldCustomerID] = @fldCustomerID".
            asColumns.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
          End If
        Next
        ' With two parameters the text ends in "WHERE [a] = @a AND [b] LIKE @b". With none, no
        ' WHERE is added and every row in SALES is read.
        If (asColumns.Count > 0) Then sSQL += " WHERE " + Join(asColumns.ToArray, " AND ")
        ' No transaction is passed here, so this method cannot be used on a connection that holds
        ' a pending local transaction; SqlClient refuses such commands.
        Using cmSELECT As New SqlCommand(sSQL, scConnection)
          ' The timeout is in seconds; if it is exceeded, the resulting SqlException is wrapped by
          ' the generic handler like any other failure.
          cmSELECT.CommandTimeout = 5
          ' The caller's parameter objects are attached as they are, so their names match the
          ' placeholders written into the WHERE text above.
          cmSELECT.Parameters.AddRange(aspParams)
          Using daSELECT As New SqlDataAdapter(cmSELECT)
            ' The data set is created only on the success path; if Fill throws, the method exits
            ' through the handlers and never returns a partly filled set.
            dsSalesAll = New clsDsSALES
            ' Fill opens the connection if it is closed and closes it again afterwards; rows go
            ' into the data set's table named "SALES".
            daSELECT.Fill(dsSalesAll, "SALES")
          End Using 'daSELECT As New SqlDataAdapter(cmSELECT)
        End Using 'cmSELECT As New SqlCommand(sSQL, scConnection)

      Catch nexception As ThreadAbortException
        ' ThreadAbortException is caught before the general handler so that it is traced and
        ' rethrown as it is, not wrapped.
        otTrace.Exception(nexception)
        Throw

      Catch extException As Exception
        otTrace.Exception(extException)
        ' The original exception is kept as InnerException, and its message is appended so the
        ' caller sees the database error text.
        Throw New ApplicationException("clsDbSALES.GetRecord: Error retrieving data from table ""SALES"": " + extException.Message, extException)
      End Try

      ' Reached only when the query succeeded, so the value is always a filled data set here.
      Return dsSalesAll

    End Using 'otTrace As New TraceObject
  End Function 'GetRecordLike

  '=========================================================================================================
  ' Returns first record from the SALES table.
  '=========================================================================================================
  Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDrSALES
    ' Reads the whole table within the given transaction and keeps only the first row returned;
    ' with no ORDER BY, which row comes first is up to the server.
    Using otTrace As New TraceObject
      Dim drSales As clsDrSALES = Nothing
      Dim sSQL As String = "" _
                         & "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"
      Try
        ' The transaction must belong to scConnection; passing Nothing runs the command outside
        ' any transaction.
        Using cmSELECT As New SqlCommand(sSQL, scConnection, stTransaction)
          cmSELECT.CommandTimeout = 5
          Using daSELECT As New SqlDataAdapter(cmSELECT)
            Using dtSales As New clsDtSALES
              daSELECT.Fill(dtSales)
              ' An empty table leaves drSales as Nothing, so callers must test for Nothing before
              ' reading fields.
              If (dtSales.Rows.Count > 0) Then drSales = CType(dtSales.Rows(0), clsDrSALES)
            End Using
          End Using
        End Using 'cmSELECT As New SqlCommand(sSQL, scConnection)

      Catch nexception As ThreadAbortException
        otTrace.Exception(nexception)
        Throw

      Catch extException As Exception
        otTrace.Exception(extException)
        Throw New ApplicationException("clsDbSALES.GetDataRow: Error retrieving data from table ""SALES"": " + extException.Message, extException)
      End Try

      Return drSales

    End Using 'otTrace As New TraceObject
  End Function 'GetDataRow

  '=========================================================================================================
  ' Returns first record from the SALES table.
  '=========================================================================================================
  Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrSALES
    ' Same WHERE building as GetRecordLike, but every condition uses equality even for string
    ' values, and only the first matching row is returned.
    Using otTrace As New TraceObject
      Dim drSales As clsDrSALES = Nothing
      Dim asColumns As New List(Of String)
      Dim sSQL As String = "" _
                         & "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"
      Try
        For Each spParam As SqlParameter In aspParams
          If (Not spParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
          ' There is no LIKE branch here, so a string value such as "AB%" is compared literally
          ' with the % included.
          asColumns.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
        Next
        If (asColumns.Count > 0) Then sSQL += " WHERE " + Join(asColumns.ToArray, " AND ")
        Using cmSELECT As New SqlCommand(sSQL, scConnection, stTransaction)
          cmSELECT.CommandTimeout = 5
          ' The parameters are added after the text is complete; their names must stay identical
          ' to the placeholders built in the loop.
          cmSELECT.Parameters.AddRange(aspParams)
          Using daSELECT As New SqlDataAdapter(cmSELECT)
            Using dtSales As New clsDtSALES
              daSELECT.Fill(dtSales)
              ' If several rows match, only the first is kept; if none match, the result is
              ' Nothing.
              If (dtSales.Rows.Count > 0) Then drSales = CType(dtSales.Rows(0), clsDrSALES)
            End Using
          End Using
        End Using 'cmSELECT As New SqlCommand(sSQL, scConnection)

      Catch nexception As ThreadAbortException
        otTrace.Exception(nexception)
        Throw

      Catch extException As Exception
        otTrace.Exception(extException)
        Throw New ApplicationException("clsDbSALES.GetDataRow: Error retrieving data from table ""SALES"": " + extException.Message, extException)
      End Try

      Return drSales

    End Using 'otTrace As New TraceObject
  End Function 'GetDataRow

  '=========================================================================================================
  ' Returns first record from the SALES table.
  '=========================================================================================================
  Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrSALES
    ' Like GetDataRow with parameters, but strings are matched with LIKE, which suits partial
    ' lookups; only the first match is returned.
    Using otTrace As New TraceObject
      Dim drSales As clsDrSALES = Nothing
      Dim asColumns As New List(Of String)
      Dim sSQL As String = "" _
                         & "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"
      Try
        For Each spParam As SqlParameter In aspParams
          If (Not spParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
          ' The choice between LIKE and equality depends on the runtime type of Value, not on the
          ' parameter's SqlDbType.
          If (TypeOf spParam.Value Is String) Then
            asColumns.Add("[" + spParam.ParameterName.Trim("@"c) + "] LIKE " + spParam.ParameterName)
          Else
            asColumns.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
          End If
        Next
        If (asColumns.Count > 0) Then sSQL += " WHERE " + Join(asColumns.ToArray, " AND ")
        Using cmSELECT As New SqlCommand(sSQL, scConnection, stTransaction)
          cmSELECT.CommandTimeout = 5
          cmSELECT.Parameters.AddRange(aspParams)
          Using daSELECT As New SqlDataAdapter(cmSELECT)
            Using dtSales As New clsDtSALES
              daSELECT.Fill(dtSales)
              ' With a pattern such as "Smith%", several rows may match, and the one returned is
              ' whichever the server sends first.
              If (dtSales.Rows.Count > 0) Then drSales = CType(dtSales.Rows(0), clsDrSALES)
            End Using
          End Using
        End Using 'cmSELECT As New SqlCommand(sSQL, scConnection)

      Catch nexception As ThreadAbortException
        otTrace.Exception(nexception)
        Throw

      Catch extException As Exception
        otTrace.Exception(extException)
        Throw New ApplicationException("clsDbSALES.GetDataRow: Error retrieving data from table ""SALES"": " + extException.Message, extException)
      End Try

      Return drSales

    End Using 'otTrace As New TraceObject
  End Function 'GetDataRowLike

  '=========================================================================================================
  ' Returns the SALES record with the given data.
  '=========================================================================================================
  Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldSaleID As Long) As clsDrSALES
    ' Looks up one sale by its fldSaleID within the given transaction.
    Using otTrace As New TraceObject
      Dim drSales As clsDrSALES = Nothing
      Dim sSQL As String = "" _
                         & "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]" _
                         & " WHERE [fldSaleID] = @fldSaleID"
      Try
        Using cmSELECT As New SqlCommand(sSQL, scConnection, stTransaction)
          cmSELECT.CommandTimeout = 5

          ' AddWithValue infers the SQL type from the .NET Long, giving a bigint parameter.
          cmSELECT.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

          Using daSELECT As New SqlDataAdapter(cmSELECT)
            Using dtSales As New clsDtSALES
              daSELECT.Fill(dtSales)
              ' Nothing means no sale has that ID; if the column allowed duplicates, only the
              ' first row would be returned.
              If (dtSales.Rows.Count > 0) Then drSales = CType(dtSales.Rows(0), clsDrSALES)
            End Using
          End Using
        End Using 'cmSELECT As New SqlCommand(sSQL, scConnection)

      Catch nexception As ThreadAbortException
        otTrace.Exception(nexception)
        Throw

      Catch extException As Exception
        otTrace.Exception(extException)
        Throw New ApplicationException("clsDbSALES.GetDataRow: Error retrieving data from table ""SALES"": " + extException.Message, extException)
      End Try

      Return drSales

    End Using 'otTrace As New TraceObject
  End Function 'GetDataRow

  '=========================================================================================================
  ' Returns a list of records from the SALES table.
  '=========================================================================================================
  Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtSALES
    ' Returns every row of SALES in server order, read within the given transaction.
    Using otTrace As New TraceObject
      Dim dtSales As clsDtSALES
      Dim sSQL As String = "" _
                         & "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"
      Try
        Using cmSELECT As New SqlCommand(sSQL, scConnection, stTransaction)
          cmSELECT.CommandTimeout = 5
          Using daSELECT As New SqlDataAdapter(cmSELECT)
            ' The table is created only after the command and adapter exist; any failure leaves
            ' the method through the handlers.
            dtSales = New clsDtSALES
            ' A SALES table with no rows yields an empty table, not Nothing.
            daSELECT.Fill(dtSales)
          End Using
        End Using

      Catch nexception As ThreadAbortException
        otTrace.Exception(nexception)
        Throw

      Catch extException As Exception
        otTrace.Exception(extException)
        Throw New ApplicationException("clsDbSALES.GetDataTable: Error retrieving data from table ""SALES"": " + extException.Message, extException)
      End Try

      Return dtSales

    End Using 'otTrace As New TraceObject
  End Function 'GetDataTable

  '=========================================================================================================
  ' Returns records from the Sales table sorted by given column.
  '=========================================================================================================
  Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtSALES
    ' Reads all rows ordered by the caller's column list, for example "fldSaleDateTime DESC,
    ' fldSaleID".
    Using otTrace As New TraceObject
      Dim dtSales As clsDtSALES
      ' The ORDER BY text is placed in the statement before validation, but the statement is not
      ' run until ValidateOrderBy has accepted it.
      Dim sSQL As String = "" _
                         & "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES] ORDER BY " + strOrderBy
      Try
        ' A rejected or empty order list throws here, before any command is created, and the
        ' caller receives it wrapped by the generic handler.
        ValidateOrderBy(strOrderBy)
        Using cmSELECT As New SqlCommand(sSQL, scConnection, stTransaction)
          cmSELECT.CommandTimeout = 5
          Using daSELECT As New SqlDataAdapter(cmSELECT)
            dtSales = New clsDtSALES
            daSELECT.Fill(dtSales)
          End Using
        End Using

      Catch nexception As ThreadAbortException
        otTrace.Exception(nexception)
        Throw

      Catch extException As Exception
        otTrace.Exception(extException)
        Throw New ApplicationException("clsDbSALES.GetDataTable: Error retrieving data from table ""SALES"": " + extException.Message, extException)
      End Try

      Return dtSales

    End Using 'otTrace As New TraceObject
  End Function 'GetDataTableSort

  '=========================================================================================================
  ' Returns a list of records from the SALES table.
  '=========================================================================================================
  Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtSALES
    ' Returns all rows whose columns equal the given parameter values; string values are compared
    ' with equality, not LIKE.
    Using otTrace As New TraceObject
      Dim dtSales As clsDtSALES
      Dim asColumns As New List(Of String)
      Dim sSQL As String = "" _
                         & "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"
      Try
        For Each spParam As SqlParameter In aspParams
          If (Not spParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
          ' Example: "@fldSalesShiftID" = 7 produces "[fldSalesShiftID] = @fldSalesShiftID".
          asColumns.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
        Next
        If (asColumns.Count > 0) Then sSQL += " WHERE " + Join(asColumns.ToArray, " AND ")
        Using cmSELECT As New SqlCommand(sSQL, scConnection, stTransaction)
          cmSELECT.CommandTimeout = 5
          cmSELECT.Parameters.AddRange(aspParams)
          Using daSELECT As New SqlDataAdapter(cmSELECT)
            dtSales = New clsDtSALES
            ' No matching rows gives an empty table.
            daSELECT.Fill(dtSales)
          End Using
        End Using

      Catch nexception As ThreadAbortException
        otTrace.Exception(nexception)
        Throw

      Catch extException As Exception
        otTrace.Exception(extException)
        Throw New ApplicationException("clsDbSALES.GetDataTable: Error retrieving data from table ""SALES"": " + extException.Message, extException)
      End Try

      Return dtSales

    End Using 'otTrace As New TraceObject
  End Function 'GetDataTable

  '=========================================================================================================
  ' Returns records from the Sales table sorted by given column.
  '=========================================================================================================
  Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtSALES
    ' Combines exact-match filtering with a validated sort order.
    Using otTrace As New TraceObject
      Dim dtSales As clsDtSALES
      Dim asColumns As New List(Of String)
      Dim sSQL As String = "" _
                         & "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"
      Try
        For Each spParam As SqlParameter In aspParams
          If (Not spParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
          asColumns.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
        Next
        ' The WHERE clause must be appended before the ORDER BY clause, because SQL requires that
        ' order.
        If (asColumns.Count > 0) Then sSQL += " WHERE " + Join(asColumns.ToArray, " AND ")
        ' Validation runs after the parameter checks, so a name missing '@' is reported before a
        ' bad sort list.
        ValidateOrderBy(strOrderBy)
        ' With "@fldCustomerID" and "fldSaleDateTime DESC", the statement ends "WHERE
        ' [fldCustomerID] = @fldCustomerID ORDER BY fldSaleDateTime DESC".
        sSQL += " ORDER BY " + strOrderBy
        Using cmSELECT As New SqlCommand(sSQL, scConnection, stTransaction)
          cmSELECT.CommandTimeout = 5
          cmSELECT.Parameters.AddRange(aspParams)
          Using daSELECT As New SqlDataAdapter(cmSELECT)
            dtSales = New clsDtSALES
            daSELECT.Fill(dtSales)
          End Using
        End Using

      Catch nexception As ThreadAbortException
        otTrace.Exception(nexception)
        Throw

      Catch extException As Exception
        otTrace.Exception(extException)
        Throw New ApplicationException("clsDbSALES.GetDataTable: Error retrieving data from table ""SALES"": " + extException.Message, extException)
      End Try

      Return dtSales

    End Using 'otTrace As New TraceObject
  End Function 'GetDataTableSort

  '=========================================================================================================
  ' Returns a list of records from the SALES table matching the given values (LIKE for strings).
  '=========================================================================================================
  Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtSALES
    ' Returns every matching row, using LIKE for string values and equality for all other values.
    Using otTrace As New TraceObject
      Dim dtSales As clsDtSALES
      Dim asColumns As New List(Of String)
      Dim sSQL As String = "" _
                         & "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"
      Try
        For Each spParam As SqlParameter In aspParams
          If (Not spParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
          ' A numeric value passed as a string, such as "5", is compared with LIKE, not equality.
          If (TypeOf spParam.Value Is String) Then
            asColumns.Add("[" + spParam.ParameterName.Trim("@"c) + "] LIKE " + spParam.ParameterName)
          Else
            asColumns.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
          End If
        Next
        If (asColumns.Count > 0) Then sSQL += " WHERE " + Join(asColumns.ToArray, " AND ")
        Using cmSELECT As New SqlCommand(sSQL, scConnection, stTransaction)
          cmSELECT.CommandTimeout = 5
          cmSELECT.Parameters.AddRange(aspParams)
          Using daSELECT As New SqlDataAdapter(cmSELECT)
            dtSales = New clsDtSALES
            ' Without wildcards in the value, LIKE behaves much like equality, except that _ and [
            ' ] in the value still act as pattern characters.
            daSELECT.Fill(dtSales)
          End Using
        End Using

      Catch nexception As ThreadAbortException
        otTrace.Exception(nexception)
        Throw

      Catch extException As Exception
        otTrace.Exception(extException)
        Throw New ApplicationException("clsDbSALES.GetDataTable: Error retrieving data from table ""SALES"": " + extException.Message, extException)
      End Try

      Return dtSales

    End Using 'otTrace As New TraceObject
  End Function 'GetDataTableLike

  '=========================================================================================================
  ' Returns a list of records from the SALES table matching the given values (LIKE for strings), sorted
  ' by the given columns.
  '=========================================================================================================
  Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtSALES
    ' The fullest query form: a LIKE or equality filter plus a validated ORDER BY.
    Using otTrace As New TraceObject
      Dim dtSales As clsDtSALES
      Dim asColumns As New List(Of String)
      Dim sSQL As String = "" _
                         & "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"
      Try
        For Each spParam As SqlParameter In aspParams
          If (Not spParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
          If (TypeOf spParam.Value Is String) Then
            asColumns.Add("[" + spParam.ParameterName.Trim("@"c) + "] LIKE " + spParam.ParameterName)
          Else
            asColumns.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
          End If
        Next
        ' The filter is built exactly as in GetDataTableLike, and then the sort is appended.
        If (asColumns.Count > 0) Then sSQL += " WHERE " + Join(asColumns.ToArray, " AND ")
        ValidateOrderBy(strOrderBy)
        ' strOrderBy is appended only after it has passed validation on the line above.
        sSQL += " ORDER BY " + strOrderBy
        Using cmSELECT As New SqlCommand(sSQL, scConnection, stTransaction)
          cmSELECT.CommandTimeout = 5
          cmSELECT.Parameters.AddRange(aspParams)
          Using daSELECT As New SqlDataAdapter(cmSELECT)
            dtSales = New clsDtSALES
            ' Rows arrive in the requested order, and the typed table keeps that order.
            daSELECT.Fill(dtSales)
          End Using
        End Using

      Catch nexception As ThreadAbortException
        otTrace.Exception(nexception)
        Throw

      Catch extException As Exception
        otTrace.Exception(extException)
        Throw New ApplicationException("clsDbSALES.GetDataTable: Error retrieving data from table ""SALES"": " + extException.Message, extException)
      End Try

      Return dtSales

    End Using 'otTrace As New TraceObject
  End Function 'GetDataTableLikeSort

  '=========================================================================================================
  ' Ensures an ORDER BY list holds only column names, each optionally followed by ASC or DESC.
  '=========================================================================================================
  Private Shared Sub ValidateOrderBy(ByVal strOrderBy As String)
    ' A Nothing list becomes an empty string, which splits into one empty part that fails the
    ' pattern, so a sort list is always required. The list is split on commas, so "fldSaleID,
    ' fldSaleDateTime DESC" is checked as two parts.
    For Each sPart As String In If(strOrderBy, "").Split(","c)
      ' Each part may be an optional qualifier with a dot, then one word-character name (brackets
      ' allowed), then optional ASC or DESC, in any case. So "[S].[fldSaleID] asc" passes, while
      ' parts with semicolons, parentheses, quotes, operators or spaces inside a name fail and
      ' reject the whole list.
      If (Not Regex.IsMatch(sPart, "^\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?\s*$", RegexOptions.IgnoreCase)) Then Throw New ApplicationException("Invalid ORDER BY clause: " + strOrderBy)
    Next
  End Sub 'ValidateOrderBy
End Class 'clsDbSALES
