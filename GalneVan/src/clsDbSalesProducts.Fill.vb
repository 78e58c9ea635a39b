Imports System.Data.SqlClient


Partial Public NotInheritable Class clsDbSalesProducts

#Region "Public Methods"

#Region "Private Shared Methods"

  ''' -----------------------------------------------------------------------------
  ''' <summary>
  '''     Gets a datset from the database which contains a list of matching records.
  '''     (Sorted)
  ''' </summary>
  ''' <param name="strOrderBy">The fields to sort by (Used as a pre-prepared part of the SQL statement, so you can add "DESC" etc..</param>
  ''' <param name="scConnection">Optional SqlConnection object. Allows you to add concurrency control.</param>
  ''' <param name="stTransaction">Optional SqlTransaction object. Allows you to run within an ongoing transaction</param>
  ''' <remarks>Fields not set will be used as criteria for a match. If you set none, then the whole table will be returned</remarks>
  ''' -----------------------------------------------------------------------------
  Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesProducts
    ' Text values are matched with LIKE and all others with "=". The sort text is appended after
    ' the criteria.
    Using TraceObject As New modPerformance.TraceObject()   ' Profiling
      Try
        Dim strSQL As String

        ' Build the SQL statement with placeholders to receive parameters
        strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

        ' Add each criteria for the WHERE clause
        Dim liCriteria As New List(Of String)
        For Each oParam As SqlParameter In aspParams
          ' Each parameter name doubles as the column name, so "@fldSaleID" becomes "[fldSaleID]".
          ' A name that is not a column of SalesProducts fails only when the query runs. A name
          ' without the leading "@" is rejected here, before any SQL is built.
          If Not oParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
          End If
          ' Use a LIKE criteria for strings, and equal to for other types
          If TypeOf (oParam.Value) Is String Then
            ' Trim removes every leading and trailing "@", so "@Notes" gives "[Notes] LIKE
            ' @Notes". A string with no % or _ must match the whole column text, while "%milk%"
            ' matches it anywhere.
            liCriteria.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
          Else
            ' Every non-string value uses "=", and DBNull is one of them. Under SQL Server's
            ' default ANSI_NULLS setting "= NULL" matches no row, so a DBNull criterion returns an
            ' empty table.
            liCriteria.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
          End If
        Next
        ' With no parameters there is no WHERE clause, and every row of SalesProducts is returned.
        ' Several criteria are joined with AND, so a row must meet all of them.
        If liCriteria.Count > 0 Then
          ' Add the where clause to the SQL statement
          strSQL &= " WHERE " & Join(liCriteria.ToArray, " AND ")
        End If

        ' Add the ORDER BY clause to the SQL statement
        strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        ' The adapter opens a closed connection for the fill and closes it again, and leaves an
        ' already open one open. If the connection has a pending transaction, stTransaction must
        ' be that transaction, otherwise the command throws.
        Using scmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          ' Sixty seconds, twice the SqlCommand default of thirty.
          scmdCommand.CommandTimeout = 60

          ' Adds the parameters to the SqlCommand object so they can 
          ' be inserted into the SQL statement when the data is retrieved by the DataAdapter.
          scmdCommand.Parameters.AddRange(aspParams)

          Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
            ' A new dataset on every call, so the result holds only the rows of this query. Rows
            ' land in the "SalesProducts" table and are matched to its columns by name.
            GetDataSetLikeSort = New clsDsSalesProducts
            sdaDataAdapter.Fill(GetDataSetLikeSort, "SalesProducts")
          End Using
        End Using

      Catch ex As System.Threading.ThreadAbortException
        ' ThreadAbortException is passed on unchanged so callers still see an abort rather than an
        ' ApplicationException.
        TraceObject.Exception(ex)
        Throw

      Catch ex As Exception
        TraceObject.Exception(ex)
        ' Any other failure is wrapped. The original error stays as InnerException and its message
        ' is appended to the new one.
        Throw New ApplicationException("clsDbSalesProducts.GetDataSet: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' -----------------------------------------------------------------------------
  ''' <summary>
  '''     Gets a datset from the database which contains a list of matching records.
  ''' </summary>
  ''' <param name="scConnection">Optional SqlConnection object. Allows you to add concurrency control.</param>
  ''' <param name="stTransaction">Optional SqlTransaction object. Allows you to run within an ongoing transaction</param>
  ''' <param name="lngfldSaleID">The unique FK to Sales.fldSaleID  Where this is a child record.</param>
  ''' <param name="intfldSaleProductID">The unique Child ID (incremental)</param>
  ''' -----------------------------------------------------------------------------
  Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldSaleID As Long, ByVal intfldSaleProductID As Integer) As clsDsSalesProducts
    Using TraceObject As New modPerformance.TraceObject()   ' Profiling
      Try
        Dim strSQL As String

        ' Build the SQL statement with placeholders to receive parameters
        strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"
        ' Both keys must match. An unknown pair yields an empty table, not an error.
        strSQL &= " WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID"

        ' The adapter opens a closed connection and closes it afterwards. If the connection has a
        ' pending transaction, stTransaction must be that transaction.
        Using scmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          scmdCommand.CommandTimeout = 60

          ' Add the parameters to the SqlCommand object so they can be 
          ' inserted into the SQL statement when the data is retrieved
          ' by the DataAdapter.
          scmdCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
          scmdCommand.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)

          Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
            GetDataSet = New clsDsSalesProducts
            sdaDataAdapter.Fill(GetDataSet, "SalesProducts")
          End Using
        End Using

      Catch ex As System.Threading.ThreadAbortException
        TraceObject.Exception(ex)
        Throw

      Catch ex As Exception
        TraceObject.Exception(ex)
        Throw New ApplicationException("clsDbSalesProducts.GetDataSet: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' -----------------------------------------------------------------------------
  ''' <summary>
  '''     Gets a datset from the database with a single record.
  ''' </summary>
  ''' <param name="scConnection">Optional SqlConnection object. Allows you to add concurrency control.</param>
  ''' <param name="stTransaction">Optional SqlTransaction object. Allows you to run within an ongoing transaction</param>
  ''' <param name="lngfldSaleID">The unique FK to Sales.fldSaleID  Where this is a child record.</param>
  ''' <param name="intfldSaleProductID">The unique Child ID (incremental)</param>
  ''' -----------------------------------------------------------------------------
  Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldSaleID As Long, ByVal intfldSaleProductID As Integer) As clsDsSalesProducts
    Using TraceObject As New modPerformance.TraceObject()   ' Profiling
      Try
        Dim strSQL As String

        ' Build the SQL statement with placeholders to receive parameters
        strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"
        ' Both keys must match. An unknown pair yields an empty table rather than an exception.
        strSQL &= " WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID"

        Using scmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          scmdCommand.CommandTimeout = 60

          ' Add the parameters to the SqlCommand object so they can be 
          ' inserted into the SQL statement when the data is retrieved
          ' by the DataAdapter.
          scmdCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
          scmdCommand.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)

          Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
            GetRecord = New clsDsSalesProducts
            sdaDataAdapter.Fill(GetRecord, "SalesProducts")
          End Using
        End Using

      Catch ex As System.Threading.ThreadAbortException
        TraceObject.Exception(ex)
        Throw

      Catch ex As Exception
        TraceObject.Exception(ex)
        Throw New ApplicationException("clsDbSalesProducts.GetRecord: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' -----------------------------------------------------------------------------
  ''' <summary>
  '''     Gets a datset from the database with a single record.
  ''' </summary>
  ''' -----------------------------------------------------------------------------
  Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesProducts
    ' Every criterion is an equality test, whatever the type of its value.
    Using TraceObject As New modPerformance.TraceObject()   ' Profiling
      Try
        Dim strSQL As String

        ' Build the SQL statement with placeholders to receive parameters
        strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

        Dim liCriteria As New List(Of String)
        For Each oParam As SqlParameter In aspParams
          If Not oParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
          End If
          ' Strings use "=" as well, so % and _ in a value are literal here, unlike in the Like
          ' methods. For example, "10%" matches only the text "10%".
          liCriteria.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
        Next
        ' With no parameters every row is returned. Otherwise all criteria must hold together.
        If liCriteria.Count > 0 Then
          ' Add the where clause to the SQL statement
          strSQL &= " WHERE " & Join(liCriteria.ToArray, " AND ")
        End If

        Using scmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          scmdCommand.CommandTimeout = 60

          ' Adds the parameters to the SqlCommand object so they can 
          ' be inserted into the SQL statement when the data is retrieved by the DataAdapter.
          scmdCommand.Parameters.AddRange(aspParams)

          Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
            GetRecord = New clsDsSalesProducts
            sdaDataAdapter.Fill(GetRecord, "SalesProducts")
          End Using
        End Using

      Catch ex As System.Threading.ThreadAbortException
        TraceObject.Exception(ex)
        Throw

      Catch ex As Exception
        TraceObject.Exception(ex)
        Throw New ApplicationException("clsDbSalesProducts.GetRecord: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' -----------------------------------------------------------------------------
  ''' <summary>
  '''     Gets a datset from the database which contains a list of matching records.
  ''' </summary>
  ''' <param name="scConnection">Optional SqlConnection object. Allows you to add concurrency control.</param>
  ''' <param name="stTransaction">Optional SqlTransaction object. Allows you to run within an ongoing transaction</param>
  ''' <remarks>Fields not set will be used as criteria for a match. If you set none, then the whole table will be returned</remarks>
  ''' -----------------------------------------------------------------------------
  Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesProducts
    ' This works like GetDataSetLikeSort, but no ORDER BY is added, so row order is whatever the
    ' server returns.
    Using TraceObject As New modPerformance.TraceObject()   ' Profiling
      Try
        Dim strSQL As String

        ' Build the SQL statement with placeholders to receive parameters
        strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

        ' Add each criteria for the WHERE clause
        Dim liCriteria As New List(Of String)
        For Each oParam As SqlParameter In aspParams
          If Not oParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
          End If
          ' Use a LIKE criteria for strings, and equal to for other types
          If TypeOf (oParam.Value) Is String Then
            ' "@fldSaleProductCode" with "AB%" gives "[fldSaleProductCode] LIKE
            ' @fldSaleProductCode" and matches every code that starts with AB.
            liCriteria.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
          Else
            ' A DBNull value ends up here, and "= NULL" matches no row under the default
            ' ANSI_NULLS setting.
            liCriteria.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
          End If
        Next
        If liCriteria.Count > 0 Then
          ' Add the where clause to the SQL statement
          strSQL &= " WHERE " & Join(liCriteria.ToArray, " AND ")
        End If

        Using scmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          scmdCommand.CommandTimeout = 60

          ' Adds the parameters to the SqlCommand object so they can 
          ' be inserted into the SQL statement when the data is retrieved by the DataAdapter.
          scmdCommand.Parameters.AddRange(aspParams)

          Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
            GetRecordLike = New clsDsSalesProducts
            sdaDataAdapter.Fill(GetRecordLike, "SalesProducts")
          End Using
        End Using

      Catch ex As System.Threading.ThreadAbortException
        TraceObject.Exception(ex)
        Throw

      Catch ex As Exception
        TraceObject.Exception(ex)
        Throw New ApplicationException("clsDbSalesProducts.GetRecord: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

#End Region

#Region "Public Shared Methods"

  ''' -----------------------------------------------------------------------------
  ''' <summary>
  '''     Fills the specified dataset with the records
  ''' </summary>
  ''' <param name="dsDataSet">DataSet object to fill</param>
  ''' -----------------------------------------------------------------------------
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
    ' Returns the whole table with no WHERE clause and no ORDER BY, so the order of rows is not
    ' fixed.
    Using TraceObject As New modPerformance.TraceObject()   ' Profiling
      Try
        Dim strSQL As String

        ' Build the SQL statement with placeholders to receive parameters
        strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

        ' The method opens its own connection from g_strConnectionString, so this read never joins
        ' a caller's transaction. The Using block closes the connection even when the fill throws.
        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using scmdCommand As New SqlCommand(strSQL, scConnection)
            scmdCommand.CommandTimeout = 60

            Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
              ' Fill adds to any rows already in the caller's table. Where that table has a
              ' primary key, rows with a matching key are refreshed instead of duplicated.
              sdaDataAdapter.Fill(dsDataSet, "SalesProducts")
            End Using
          End Using
          scConnection.Close()
        End Using

      Catch ex As System.Threading.ThreadAbortException
        TraceObject.Exception(ex)
        Throw

      Catch ex As Exception
        TraceObject.Exception(ex)
        ' Reading into a DataSet that has no matching columns still runs. The adapter adds the
        ' missing columns by name.
        Throw New ApplicationException("clsDbSalesProducts.Fill: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' -----------------------------------------------------------------------------
  ''' <summary>
  '''     Fills the specified dataset with the records (Sorted)
  ''' </summary>
  ''' <param name="dsDataSet">DataSet object to fill</param>
  ''' <param name="strOrderBy">The fields to sort by (Used as a pre-prepared part of the SQL statement, so you can add "DESC" etc..</param>
  ''' -----------------------------------------------------------------------------
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
    ' Every row of the table is read, sorted by strOrderBy. That text must be a valid sort list,
    ' and an empty one fails the query.
    Using TraceObject As New modPerformance.TraceObject()   ' Profiling
      Try
        Dim strSQL As String

        ' Build the SQL statement with placeholders to receive parameters
        strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        ' This is a separate connection with no transaction. It is closed even when the fill
        ' throws.
        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          Using scmdCommand As New SqlCommand(strSQL, scConnection)
            scmdCommand.CommandTimeout = 60

            Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
              ' Rows are appended to the caller's table. Where the table has a primary key, rows
              ' with an existing key are refreshed.
              sdaDataAdapter.Fill(dsDataSet, "SalesProducts")
            End Using
          End Using
          scConnection.Close()
        End Using

      Catch ex As System.Threading.ThreadAbortException
        TraceObject.Exception(ex)
        Throw

      Catch ex As Exception
        TraceObject.Exception(ex)
        Throw New ApplicationException("clsDbSalesProducts.Fill: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' -----------------------------------------------------------------------------
  ''' <summary>
  '''     Fills the specified dataset with the records which match the criteria
  ''' </summary>
  ''' <param name="dsDataSet">DataSet object to fill</param>
  ''' -----------------------------------------------------------------------------
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
    ' Every criterion is an equality test, including strings, so % and _ are literal.
    Using TraceObject As New modPerformance.TraceObject()   ' Profiling
      Try
        Dim strSQL As String

        ' Build the SQL statement with placeholders to receive parameters
        strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

        Dim liCriteria As New List(Of String)
        ' Each name without its "@" is used as the column name, so a name that is not a column
        ' fails when the query runs.
        For Each oParam As SqlParameter In aspParams
          If Not oParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
          End If
          liCriteria.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
        Next
        ' With no parameters every row is returned. Otherwise all criteria must match.
        If liCriteria.Count > 0 Then
          ' Add the where clause to the SQL statement
          strSQL &= " WHERE " & Join(liCriteria.ToArray, " AND ")
        End If

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          ' The parameters join this command's collection and stay there, so the same objects
          ' cannot be reused in another call.
          Using scmdCommand As New SqlCommand(strSQL, scConnection)
            scmdCommand.CommandTimeout = 60
            ' Adds the parameters to the SqlCommand object so they can 
            ' be inserted into the SQL statement when the data is retrieved
            ' by the DataAdapter.
            scmdCommand.Parameters.AddRange(aspParams)

            Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
              ' Appends to any rows already in the caller's table.
              sdaDataAdapter.Fill(dsDataSet, "SalesProducts")
            End Using
          End Using
          scConnection.Close()
        End Using

      Catch ex As System.Threading.ThreadAbortException
        TraceObject.Exception(ex)
        Throw

      Catch ex As Exception
        TraceObject.Exception(ex)
        Throw New ApplicationException("clsDbSalesProducts.Fill: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' -----------------------------------------------------------------------------
  ''' <summary>
  '''     Fills the specified dataset with the records which match the criteria (Sorted)
  ''' </summary>
  ''' <param name="dsDataSet">DataSet object to fill</param>
  ''' <param name="strOrderBy">The fields to sort by (Used as a pre-prepared part of the SQL statement, so you can add "DESC" etc..</param>
  ''' -----------------------------------------------------------------------------
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
    ' Equality criteria come first, then the sort text is appended.
    Using TraceObject As New modPerformance.TraceObject()   ' Profiling
      Try
        Dim strSQL As String

        ' Build the SQL statement with placeholders to receive parameters
        strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

        Dim liCriteria As New List(Of String)
        For Each oParam As SqlParameter In aspParams
          If Not oParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
          End If
          ' Strings are compared with "=", so wildcards in them are matched literally.
          liCriteria.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
        Next
        If liCriteria.Count > 0 Then
          ' Add the where clause to the SQL statement
          strSQL &= " WHERE " & Join(liCriteria.ToArray, " AND ")
        End If
        ' Add the ORDER BY clause to the SQL statement
        strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          ' The parameters stay attached to this command after disposal, so fresh ones are needed
          ' on every call.
          Using scmdCommand As New SqlCommand(strSQL, scConnection)
            scmdCommand.CommandTimeout = 60
            ' Adds the parameters to the SqlCommand object so they can 
            ' be inserted into the SQL statement when the data is retrieved
            ' by the DataAdapter.
            scmdCommand.Parameters.AddRange(aspParams)

            Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
              sdaDataAdapter.Fill(dsDataSet, "SalesProducts")
            End Using
          End Using
          scConnection.Close()
        End Using

      Catch ex As System.Threading.ThreadAbortException
        TraceObject.Exception(ex)
        Throw

      Catch ex As Exception
        TraceObject.Exception(ex)
        Throw New ApplicationException("clsDbSalesProducts.Fill: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' -----------------------------------------------------------------------------
  ''' <summary>
  '''     Fills the specified dataset with the records which match the criteria
  ''' </summary>
  ''' <param name="dsDataSet">DataSet object to fill</param>
  ''' -----------------------------------------------------------------------------
  Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
    ' Strings are matched with LIKE and other values with "=". No sort is applied.
    Using TraceObject As New modPerformance.TraceObject()   ' Profiling
      Try
        Dim strSQL As String

        ' Build the SQL statement with placeholders to receive parameters
        strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

        Dim liCriteria As New List(Of String)
        For Each oParam As SqlParameter In aspParams
          If Not oParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
          End If
          ' Use a LIKE criteria for strings, and equal to for other types
          If TypeOf (oParam.Value) Is String Then
            ' A value with no % or _ must match the whole column text.
            liCriteria.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
          Else
            ' A DBNull value lands here and matches no row under the default ANSI_NULLS setting.
            liCriteria.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
          End If
        Next
        If liCriteria.Count > 0 Then
          ' Add the where clause to the SQL statement
          strSQL &= " WHERE " & Join(liCriteria.ToArray, " AND ")
        End If

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          ' Fresh SqlParameter objects are needed on each call, because these remain in this
          ' command's collection.
          Using scmdCommand As New SqlCommand(strSQL, scConnection)
            scmdCommand.CommandTimeout = 60
            ' Adds the parameters to the SqlCommand object so they can 
            ' be inserted into the SQL statement when the data is retrieved
            ' by the DataAdapter.
            scmdCommand.Parameters.AddRange(aspParams)

            Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
              sdaDataAdapter.Fill(dsDataSet, "SalesProducts")
            End Using
          End Using
          scConnection.Close()
        End Using

      Catch ex As System.Threading.ThreadAbortException
        TraceObject.Exception(ex)
        Throw

      Catch ex As Exception
        TraceObject.Exception(ex)
        Throw New ApplicationException("clsDbSalesProducts.Fill: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' -----------------------------------------------------------------------------
  ''' <summary>
  '''     Fills the specified dataset with the records which match the criteria
  ''' </summary>
  ''' <param name="dsDataSet">DataSet object to fill</param>
  ''' <param name="strOrderBy">The fields to sort by (Used as a pre-prepared part of the SQL statement, so you can add "DESC" etc..</param>
  ''' -----------------------------------------------------------------------------
  Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
    ' LIKE for strings and "=" for other values, followed by the sort text, which must not be
    ' empty.
    Using TraceObject As New modPerformance.TraceObject()   ' Profiling
      Try
        Dim strSQL As String

        ' Build the SQL statement with placeholders to receive parameters
        strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

        Dim liCriteria As New List(Of String)
        For Each oParam As SqlParameter In aspParams
          If Not oParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
          End If
          ' Use a LIKE criteria for strings, and equal to for other types
          If TypeOf (oParam.Value) Is String Then
            ' For example "%milk%" on "@fldSaleProductDescription" matches any description that
            ' contains milk.
            liCriteria.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
          Else
            liCriteria.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
          End If
        Next
        If liCriteria.Count > 0 Then
          ' Add the where clause to the SQL statement
          strSQL &= " WHERE " & Join(liCriteria.ToArray, " AND ")
        End If
        ' Add the ORDER BY clause to the SQL statement
        strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()

          ' The parameters stay attached to this command, so the same instances cannot be passed
          ' again.
          Using scmdCommand As New SqlCommand(strSQL, scConnection)
            scmdCommand.CommandTimeout = 60
            ' Adds the parameters to the SqlCommand object so they can 
            ' be inserted into the SQL statement when the data is retrieved
            ' by the DataAdapter.
            scmdCommand.Parameters.AddRange(aspParams)

            Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
              ' Rows are appended to the caller's table. Where the table has a primary key, rows
              ' with an existing key are refreshed.
              sdaDataAdapter.Fill(dsDataSet, "SalesProducts")
            End Using
          End Using
          scConnection.Close()
        End Using

      Catch ex As System.Threading.ThreadAbortException
        TraceObject.Exception(ex)
        Throw

      Catch ex As Exception
        TraceObject.Exception(ex)
        Throw New ApplicationException("clsDbSalesProducts.Fill: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
      End Try
    End Using
  End Sub
#End Region

#End Region

End Class
