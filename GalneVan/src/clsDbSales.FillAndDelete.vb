Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbSales

#Region "Fill"

  ''' <summary>
  ''' Reads the record with the given ID from the table "Sales" into the specified data set
  ''' </summary>
  ''' <param name="dsDataSet">The data set to fill</param>
  ''' <param name="strOrderBy">Sort order of the result</param>
  ''' <param name="scConnection">Open sql connection</param>
  ''' <param name="lngfldSaleID">Value for field [fldSaleID]</param>
  ''' <remarks>If there are no records with the given ID, a table is created but left empty</remarks>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldSaleID As Int64)

    ' Fill adds rows to an existing "Sales" table in dsDataSet rather than replacing it, so clear
    ' that table first when a fresh read is needed. This overload sets no transaction on the
    ' command, so it cannot run while the connection has a pending local transaction; SqlClient
    ' refuses such a command.
    Using objTrace As New TraceObject
      ' The timeout set below is 60 seconds, twice the SqlClient default of 30.
      Try
        'Provide the query string with a parameter placeholder.
        Dim c_cstrSelectSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales] WHERE [fldSaleID] = @fldSaleID ORDER BY " & ValidateSalesOrderBy(strOrderBy)

        'Create the command and set its parameters.
        Using cmSelect As New SqlCommand(c_cstrSelectSQL, scConnection)

          'Set timeout to longer value.
          cmSelect.CommandTimeout = 60

          'Set Parameters
          cmSelect.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

          'Create and fill the data adapter 
          Using daDataAdapter As New SqlClient.SqlDataAdapter(cmSelect)

            'Fill the data table in the data set
            daDataAdapter.Fill(dsDataSet, "Sales")

          End Using

        End Using

      Catch exError As Threading.ThreadAbortException
        ' ThreadAbortException is caught on its own so it is logged and rethrown unwrapped. The
        ' runtime raises it again at the end of the catch in any case.
        objTrace.Exception(exError)
        Throw

      Catch exError As Exception
        objTrace.Exception(exError)
        ' Every other failure comes out as ApplicationException with the original as
        ' InnerException. This includes the ArgumentException for a rejected sort order, so
        ' callers must look at InnerException for the SQL or validation error.
        Throw New ApplicationException("clsDbSales.Fill: Error retrieving data from table ""Sales"": " & exError.Message, exError)

      End Try
    End Using

  End Sub

  ''' <summary>
  ''' Reads all records from the table "Sales" into the specified data set
  ''' </summary>
  ''' <param name="dsDataSet">The data set to fill</param>
  ''' <param name="scConnection">Open sql connection</param>
  ''' <remarks>If there are no records, a table is created but left empty</remarks>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)

    ' There is no filter and no ORDER BY, so the row order is whatever the server returns.
    Using objTrace As New TraceObject
      Try
        'Provide the query string with a parameter placeholder.
        Const c_cstrSelectSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"

        'Create the command and set its parameters.
        Using cmSelect As New SqlCommand(c_cstrSelectSQL, scConnection, stTransaction)

          'Set timeout to longer value.
          cmSelect.CommandTimeout = 60

          'Create and fill the data adapter 
          Using daDataAdapter As New SqlClient.SqlDataAdapter(cmSelect)

            'Fill the data table in the data set
            daDataAdapter.Fill(dsDataSet, "Sales")

          End Using

        End Using

      Catch exError As Threading.ThreadAbortException
        objTrace.Exception(exError)
        Throw

      Catch exError As Exception
        objTrace.Exception(exError)
        Throw New ApplicationException("clsDbSales.Fill: Error retrieving data from table ""Sales"": " & exError.Message, exError)

      End Try
    End Using

  End Sub

  ''' <summary>
  ''' Reads all records from the table "Sales" into the specified data set
  ''' </summary>
  ''' <param name="dsDataSet">The data set to fill</param>
  ''' <param name="strOrderBy">Sort order of the result</param>
  ''' <param name="scConnection">Open sql connection</param>
  ''' <remarks>If there are no records, a table is created but left empty</remarks>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)

    Using objTrace As New TraceObject
      Try
        'Provide the query string with a parameter placeholder.
        Dim c_cstrSelectSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales] ORDER BY " & ValidateSalesOrderBy(strOrderBy)

        'Create the command and set its parameters.
        Using cmSelect As New SqlCommand(c_cstrSelectSQL, scConnection, stTransaction)

          'Set timeout to longer value.
          cmSelect.CommandTimeout = 60

          'Create and fill the data adapter 
          Using daDataAdapter As New SqlClient.SqlDataAdapter(cmSelect)

            'Fill the data table in the data set
            daDataAdapter.Fill(dsDataSet, "Sales")

          End Using

        End Using

      Catch exError As Threading.ThreadAbortException
        objTrace.Exception(exError)
        Throw

      Catch exError As Exception
        objTrace.Exception(exError)
        Throw New ApplicationException("clsDbSales.Fill: Error retrieving data from table ""Sales"": " & exError.Message, exError)

      End Try
    End Using

  End Sub



  ''' <summary>
  ''' Fills the specified data set with table "Sales" data for the given sql connection, sql transaction and where filter
  ''' </summary>
  ''' <param name="dsDataSet">The data set that needs to be filled with data</param>
  ''' <param name="scConnection">Open sql connection</param>
  ''' <param name="stTransaction">Open sql transaction</param>
  ''' <param name="aspParams">Filtering parameters used to fill data set</param>
  ''' <remarks>The field names in the sql statement need to be prefixed by '@'. The table name
  ''' in the sql statement needs to be enclosed in brackets '[' and ']'. Example:
  '''   clsDbMyTable.Fill(dsMyTable, scConnection, stTransaction, New SqlParameters("@Title", "My Title", "@Age", 5))
  ''' </remarks>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

    Using objTrace As New TraceObject
      Try
        ' Each parameter name, less its "@", is taken as the column name, so "@fldOperatorCode"
        ' yields "[fldOperatorCode] = @fldOperatorCode". Names must match columns exactly; an
        ' unknown name fails only when the command runs. The parameters are added to this
        ' command's collection as they are, and SqlClient rejects a SqlParameter already held by
        ' another command's collection, so pass new instances on each call.
        Dim sTemp As String

        Dim sParamList As New List(Of String)

        'Provide the query string with a parameter placeholder.
        Const c_cstrSelectSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"

        sTemp = c_cstrSelectSQL

        'Validate
        For Each spParam In aspParams
          ' This ApplicationException is thrown inside the Try, so callers receive it wrapped in a
          ' second ApplicationException.
          If Not spParam.ParameterName.StartsWith("@"C) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' Trim removes "@" from both ends of the name, so "@Name@" also maps to [Name].
          sParamList.Add("[" & spParam.ParameterName.Trim("@"C) & "] = " & spParam.ParameterName)
        Next

        ' With no parameters there is no WHERE and every sale is read. A parameter whose value is
        ' DBNull gives "= @name", which matches no rows under the default ANSI_NULLS setting.
        If sParamList.Count > 0 Then
          sTemp &= " WHERE " & Join(sParamList.ToArray, " AND ")
        End If

        'Create the command and set its parameters.
        Using cmSelect As New SqlCommand(sTemp, scConnection, stTransaction)

          'Set timeout to longer value.
          cmSelect.CommandTimeout = 60

          'Set Parameters
          cmSelect.Parameters.AddRange(aspParams)

          'Create and fill the data adapter 
          Using daDataAdapter As New SqlClient.SqlDataAdapter(cmSelect)

            'Fill the data table in the data set
            daDataAdapter.Fill(dsDataSet, "Sales")

          End Using

        End Using


      Catch exError As Threading.ThreadAbortException
        objTrace.Exception(exError)
        Throw

      Catch exError As Exception
        objTrace.Exception(exError)
        Throw New ApplicationException("clsDbSales.Fill: Error retrieving data from table ""Sales"": " & exError.Message, exError)

      End Try
    End Using
  End Sub


  ''' <summary>
  ''' Same filter rules as the filtered Fill, with the validated sort order appended last.
  ''' </summary>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

    Using objTrace As New TraceObject
      Try
        Dim sTemp As String

        Dim sParamList As New List(Of String)

        'Provide the query string with a parameter placeholder.
        Const c_cstrSelectSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"

        sTemp = c_cstrSelectSQL

        'Validate
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@"C) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          sParamList.Add("[" & spParam.ParameterName.Trim("@"C) & "] = " & spParam.ParameterName)
        Next

        If sParamList.Count > 0 Then
          sTemp &= " WHERE " & Join(sParamList.ToArray, " AND ")
        End If

        ' ORDER BY cannot take a parameter, so the sort text is concatenated only after passing
        ' ValidateSalesOrderBy. It must come after the WHERE clause built above.
        sTemp &= " ORDER BY " & ValidateSalesOrderBy(strOrderBy)

        'Create the command and set its parameters.
        Using cmSelect As New SqlCommand(sTemp, scConnection, stTransaction)

          'Set timeout to longer value.
          cmSelect.CommandTimeout = 60

          'Set Parameters
          cmSelect.Parameters.AddRange(aspParams)

          'Create and fill the data adapter 
          Using daDataAdapter As New SqlClient.SqlDataAdapter(cmSelect)

            'Fill the data table in the data set
            daDataAdapter.Fill(dsDataSet, "Sales")

          End Using

        End Using


      Catch exError As Threading.ThreadAbortException
        objTrace.Exception(exError)
        Throw

      Catch exError As Exception
        objTrace.Exception(exError)
        Throw New ApplicationException("clsDbSales.Fill: Error retrieving data from table ""Sales"": " & exError.Message, exError)

      End Try
    End Using

  End Sub


  ''' <summary>
  ''' Fills the specified data set with table "Sales" data for the given sql connection and with a like where filter
  ''' </summary>
  ''' <param name="dsDataSet">The data set that needs to be filled with data</param>
  ''' <param name="scConnection">Open sql connection</param>
  ''' <param name="stTransaction">Open sql transaction</param>
  ''' <param name="aspParams">Filtering parameters used to fill data set</param>
  ''' <remarks>The field names in the sql statement need to be prefixed by '@'. The table name
  ''' in the sql statement needs to be enclosed in brackets '[' and ']'. Example:
  '''   clsDbMyTable.FillLike(dsMyTable, scConnection, stTransaction, New SqlParameters("@Title", "My Title", "@Age", 5))
  ''' </remarks>
  Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

    ' String values are compared with LIKE, so the caller supplies the wildcards. "Smith%" finds
    ' values starting with Smith, while "Smith" matches only that exact text, apart from any "_"
    ' or "%" it contains. Other value types, such as Int64, still use "=".
    Using objTrace As New TraceObject
      Try
        Dim sTemp As String

        Dim sParamList As New List(Of String)

        'Provide the query string with a parameter placeholder.
        Const c_cstrSelectSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"

        sTemp = c_cstrSelectSQL

        'Validate
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@"C) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

          'Use "Like" for string parameters
          If TypeOf spParam.Value Is String Then
            ' The test is on the type of Value, not on DbType, so a string value always gets LIKE
            ' whatever DbType was set.
            sParamList.Add("[" & spParam.ParameterName.Trim("@"C) & "] LIKE " & spParam.ParameterName)
          Else
            sParamList.Add("[" & spParam.ParameterName.Trim("@"C) & "] = " & spParam.ParameterName)
          End If

        Next

        If sParamList.Count > 0 Then
          sTemp &= " WHERE " & Join(sParamList.ToArray, " AND ")
        End If

        'Create the command and set its parameters.
        Using cmSelect As New SqlCommand(sTemp, scConnection, stTransaction)

          'Set timeout to longer value.
          cmSelect.CommandTimeout = 60

          'Set Parameters
          cmSelect.Parameters.AddRange(aspParams)

          'Create and fill the data adapter 
          Using daDataAdapter As New SqlClient.SqlDataAdapter(cmSelect)

            'Fill the data table in the data set
            daDataAdapter.Fill(dsDataSet, "Sales")

          End Using

        End Using


      Catch exError As Threading.ThreadAbortException
        objTrace.Exception(exError)
        Throw

      Catch exError As Exception
        objTrace.Exception(exError)
        Throw New ApplicationException("clsDbSales.Fill: Error retrieving data from table ""Sales"": " & exError.Message, exError)

      End Try
    End Using
  End Sub


  ''' <summary>
  ''' FillLike filtering combined with the validated sort order; string values still use LIKE.
  ''' </summary>
  Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

    Using objTrace As New TraceObject
      Try
        Dim sTemp As String

        Dim sParamList As New List(Of String)

        'Provide the query string with a parameter placeholder.
        Const c_cstrSelectSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"

        sTemp = c_cstrSelectSQL

        'Validate
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@"C) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

          'Use "Like" for string parameters
          If TypeOf spParam.Value Is String Then
            sParamList.Add("[" & spParam.ParameterName.Trim("@"C) & "] LIKE " & spParam.ParameterName)
          Else
            sParamList.Add("[" & spParam.ParameterName.Trim("@"C) & "] = " & spParam.ParameterName)
          End If

        Next

        If sParamList.Count > 0 Then
          sTemp &= " WHERE " & Join(sParamList.ToArray, " AND ")
        End If

        sTemp &= " ORDER BY " & ValidateSalesOrderBy(strOrderBy)

        'Create the command and set its parameters.
        Using cmSelect As New SqlCommand(sTemp, scConnection, stTransaction)

          'Set timeout to longer value.
          cmSelect.CommandTimeout = 60

          'Set Parameters
          cmSelect.Parameters.AddRange(aspParams)

          'Create and fill the data adapter 
          Using daDataAdapter As New SqlClient.SqlDataAdapter(cmSelect)

            'Fill the data table in the data set
            daDataAdapter.Fill(dsDataSet, "Sales")

          End Using

        End Using


      Catch exError As Threading.ThreadAbortException
        objTrace.Exception(exError)
        Throw

      Catch exError As Exception
        objTrace.Exception(exError)
        Throw New ApplicationException("clsDbSales.Fill: Error retrieving data from table ""Sales"": " & exError.Message, exError)

      End Try
    End Using
  End Sub


  ''' <summary>
  ''' Fills the specified data set with table "Sales" data for the given sql connection
  ''' </summary>
  ''' <param name="dsDataSet">The data set that needs to be filled with data</param>
  ''' <param name="scConnection">Open sql connection</param>
  ''' <param name="stTransaction">Open sql transaction</param>
  ''' <param name="lngfldSaleID">Value for field [fldSaleID]</param>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldSaleID As Int64)

    ' AddWithValue with an Int64 gives a bigint parameter. If no sale has this ID, the table is
    ' created but left empty.
    Using objTrace As New TraceObject
      Try
        'Provide the query string with a parameter placeholder.
        Const c_cstrSelectSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales] WHERE [fldSaleID] = @fldSaleID"

        'Create the command and set its parameters.
        Using cmSelect As New SqlCommand(c_cstrSelectSQL, scConnection, stTransaction)

          'Set timeout to longer value.
          cmSelect.CommandTimeout = 60

          'Set Parameters
          cmSelect.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

          'Create and fill the data adapter 
          Using daDataAdapter As New SqlClient.SqlDataAdapter(cmSelect)

            'Fill the data table in the data set
            daDataAdapter.Fill(dsDataSet, "Sales")

          End Using

        End Using

      Catch exError As Threading.ThreadAbortException
        objTrace.Exception(exError)
        Throw

      Catch exError As Exception
        objTrace.Exception(exError)
        Throw New ApplicationException("clsDbSales.Fill: Error retrieving data from table ""Sales"": " & exError.Message, exError)

      End Try
    End Using

  End Sub

  ''' <summary>
  ''' Accepts only a list of column names, each optionally followed by ASC or DESC
  ''' </summary>
  Private Shared Function ValidateSalesOrderBy(ByVal strOrderBy As String) As String
    ' Each item is a name of word characters, optionally in brackets and optionally dot-qualified,
    ' followed by an optional ASC or DESC. "fldSaleDateTime DESC, [Sales].[fldSaleID]" passes.
    ' Quotes, semicolons, parentheses or spaces inside brackets all fail.
    Const c_cstrItem As String = "\s*(\[?\w+\]?\.)*\[?\w+\]?(\s+(ASC|DESC))?\s*"
    ' The whole string must match from start to end. Empty text fails because every item needs at
    ' least one word character, and a null value makes Regex.IsMatch throw ArgumentNullException.
    ' IgnoreCase lets "asc" and "desc" through.
    If Not Regex.IsMatch(strOrderBy, "^" & c_cstrItem & "(," & c_cstrItem & ")*$", RegexOptions.IgnoreCase) Then
      Throw New ArgumentException("Invalid sort order: " & strOrderBy)
    End If
    ' The text is returned as given, spaces included. Only its shape is checked, not whether the
    ' columns exist, so an unknown column fails when the command runs.
    Return strOrderBy
  End Function

#End Region

  ''' <summary>
  ''' Uses its own connection from G_strConnectionString, so the delete commits on its own and
  ''' cannot join a caller's transaction. An ID that does not exist deletes nothing and raises no
  ''' error, because the row count from ExecuteNonQuery is discarded.
  ''' </summary>
  Friend Shared Sub Delete(ByVal lngfldSaleID As Int64)
    Using objTrace As New TraceObject
      Try
        Const c_cstrDeleteSQL As String = "DELETE FROM [Sales] WHERE [fldSaleID] = @fldSaleID"

        ' The Using disposes the connection even when ExecuteNonQuery throws, so the Close below
        ' is reached only on success.
        Using cnSql As New SqlConnection(G_strConnectionString)
          cnSql.Open()

          Using cmDelete As New SqlCommand(c_cstrDeleteSQL, cnSql)

            'Set timeout to longer value.
            cmDelete.CommandTimeout = 60

            cmDelete.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

            cmDelete.ExecuteNonQuery()

          End Using

          cnSql.Close()

        End Using

      Catch exError As Threading.ThreadAbortException
        objTrace.Exception(exError)
        Throw

      Catch exError As Exception
        objTrace.Exception(exError)
        Throw New ApplicationException("clsDbSales.Delete: Error deleting data from table ""Sales"": " & exError.Message, exError)

      End Try
    End Using
  End Sub

  Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
    Using objTrace As New TraceObject
      Try
        Dim sTemp As String

        Dim sParamList As New List(Of String)

        Const c_cstrDeleteSQL As String = "DELETE FROM [Sales]"

        sTemp = c_cstrDeleteSQL


        ' The connection is opened before the names are checked, so a rejected name still costs
        ' one open and close.
        Using cnSql As New SqlConnection(G_strConnectionString)
          cnSql.Open()

          'Validate parameters
          For Each spParam In aspParams
            If Not spParam.ParameterName.StartsWith("@"C) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
            sParamList.Add("[" & spParam.ParameterName.Trim("@"C) & "] = " & spParam.ParameterName)
          Next

          'Add where close if any parameters were added
          If sParamList.Count > 0 Then
            sTemp &= " WHERE " & Join(sParamList.ToArray, " AND ")
          End If

          Using cmDelete As New SqlCommand(sTemp, cnSql)

            'Set timeout to longer value.
            cmDelete.CommandTimeout = 60

            'Add all parameters
            cmDelete.Parameters.AddRange(aspParams)

            cmDelete.ExecuteNonQuery()

          End Using

          cnSql.Close()

        End Using

      Catch exError As Threading.ThreadAbortException
        objTrace.Exception(exError)
        Throw

      Catch exError As Exception
        objTrace.Exception(exError)
        Throw New ApplicationException("clsDbSales.Delete: Error deleting data from table ""Sales"": " & exError.Message, exError)

      End Try
    End Using
  End Sub


  ''' <summary>
  ''' ExecuteNonQuery does not open the connection, so scConnection must already be open. It must
  ''' also have no pending local transaction, because the command is given none.
  ''' </summary>
  Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal lngfldSaleID As Int64)
    Using objTrace As New TraceObject
      Try
        Const c_cstrDeleteSQL As String = "DELETE FROM [Sales] WHERE [fldSaleID] = @fldSaleID"

        Using cmDelete As New SqlCommand(c_cstrDeleteSQL, scConnection)

          'Set timeout to longer value.
          cmDelete.CommandTimeout = 60

          cmDelete.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

          cmDelete.ExecuteNonQuery()

        End Using

      Catch exError As Threading.ThreadAbortException
        objTrace.Exception(exError)
        Throw

      Catch exError As Exception
        objTrace.Exception(exError)
        Throw New ApplicationException("clsDbSales.Delete: Error deleting data from table ""Sales"": " & exError.Message, exError)

      End Try
    End Using
  End Sub

  ''' <summary>
  ''' As with the other filtered deletes, an empty aspParams removes every row in Sales, here on the
  ''' caller's connection.
  ''' </summary>
  Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
    Using objTrace As New TraceObject
      Try
        Dim sTemp As String

        Dim sParamList As New List(Of String)

        Const c_cstrDeleteSQL As String = "DELETE FROM [Sales]"

        sTemp = c_cstrDeleteSQL


        'Validate parameters
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@"C) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          sParamList.Add("[" & spParam.ParameterName.Trim("@"C) & "] = " & spParam.ParameterName)
        Next

        'Add where close if any parameters were added
        If sParamList.Count > 0 Then
          sTemp &= " WHERE " & Join(sParamList.ToArray, " AND ")
        End If

        Using cmDelete As New SqlCommand(sTemp, scConnection)

          'Set timeout to longer value.
          cmDelete.CommandTimeout = 60

          'Add all parameters
          cmDelete.Parameters.AddRange(aspParams)

          cmDelete.ExecuteNonQuery()

        End Using

      Catch exError As Threading.ThreadAbortException
        objTrace.Exception(exError)
        Throw

      Catch exError As Exception
        objTrace.Exception(exError)
        Throw New ApplicationException("clsDbSales.Delete: Error deleting data from table ""Sales"": " & exError.Message, exError)

      End Try
    End Using
  End Sub

  ''' <summary>
  ''' The delete runs inside stTransaction and is undone if the caller rolls back. stTransaction
  ''' must belong to scConnection, or SqlClient refuses the command.
  ''' </summary>
  Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldSaleID As Int64)
    Using objTrace As New TraceObject
      Try
        Const c_cstrDeleteSQL As String = "DELETE FROM [Sales] WHERE [fldSaleID] = @fldSaleID"

        Using cmDelete As New SqlCommand(c_cstrDeleteSQL, scConnection, stTransaction)

          'Set timeout to longer value.
          cmDelete.CommandTimeout = 60

          cmDelete.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

          cmDelete.ExecuteNonQuery()

        End Using

      Catch exError As Threading.ThreadAbortException
        objTrace.Exception(exError)
        Throw

      Catch exError As Exception
        objTrace.Exception(exError)
        Throw New ApplicationException("clsDbSales.Delete: Error deleting data from table ""Sales"": " & exError.Message, exError)

      End Try
    End Using
  End Sub

  ''' <summary>
  ''' An empty aspParams still deletes every row in Sales, but inside stTransaction, so a rollback
  ''' by the caller restores them.
  ''' </summary>
  Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
    Using objTrace As New TraceObject
      Try
        Dim sTemp As String

        Dim sParamList As New List(Of String)

        Const c_cstrDeleteSQL As String = "DELETE FROM [Sales]"

        sTemp = c_cstrDeleteSQL


        'Validate parameters
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@"C) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          sParamList.Add("[" & spParam.ParameterName.Trim("@"C) & "] = " & spParam.ParameterName)
        Next

        'Add where close if any parameters were added
        If sParamList.Count > 0 Then
          sTemp &= " WHERE " & Join(sParamList.ToArray, " AND ")
        End If

        Using cmDelete As New SqlCommand(sTemp, scConnection, stTransaction)

          'Set timeout to longer value.
          cmDelete.CommandTimeout = 60

          'Add all parameters
          cmDelete.Parameters.AddRange(aspParams)

          cmDelete.ExecuteNonQuery()

        End Using

      Catch exError As Threading.ThreadAbortException
        objTrace.Exception(exError)
        Throw

      Catch exError As Exception
        objTrace.Exception(exError)
        Throw New ApplicationException("clsDbSales.Delete: Error deleting data from table ""Sales"": " & exError.Message, exError)

      End Try
    End Using
  End Sub


End Class
