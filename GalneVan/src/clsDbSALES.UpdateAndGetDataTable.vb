Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSALES

#Region "Write To Database Methods"

  'Supply an Open SQL Connection and Transaction to this to save the record using that transaction.
  'A currently open SQL Connection must be supplied, but a transaction object may be omitted.
  Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                           ByVal stTransaction As SqlTransaction, _
                           ByVal drRow As clsDrSALES)
    ' The TraceObject lives for the whole call; the handlers below pass failures to it before
    ' rethrowing, and it is disposed when the Using block ends, whether the update succeeded or
    ' not.
    Using otot As New TraceObject
      Try
        ' Every column except fldSaleID is overwritten from drRow, so any field left as DBNull in
        ' drRow is stored as NULL. The column names come from the FieldName constants, while each
        ' placeholder is a fixed literal; the parameter names added below must match these
        ' placeholders exactly.
        Dim strSQL As String = _
          "UPDATE [SALES]" & _
          " SET [" & FieldNamefldSaleDateTime & "] = @fldSaleDateTime, [" & FieldNamefldOperatorCode & "] = @fldOperatorCode, [" & FieldNamefldCustomerID & "] = @fldCustomerID, [" & FieldNamefldSaleMoneyReceived & "] = @fldSaleMoneyReceived" & _
            ", [" & FieldNamefldDiscountResonID & "] = @fldDiscountResonID, [" & FieldNamefldDiscountTypeID & "] = @fldDiscountTypeID, [" & FieldNamefldSaleDiscount & "] = @fldSaleDiscount, [" & FieldNamefldSaleInvoiceNumber & "] = @fldSaleInvoiceNumber, [" & FieldNamefldSaleMarkDown & "] = @fldSaleMarkDown" & _
            ", [" & FieldNamefldSaleComputerName & "] = @fldSaleComputerName, [" & FieldNamefldSaledHold & "] = @fldSaledHold, [" & FieldNamefldSaleHoldComment & "] = @fldSaleHoldComment, [" & FieldNamefldSalesShiftID & "] = @fldSalesShiftID, [" & FieldNamefldSaleGrandTotalEx & "] = @fldSaleGrandTotalEx" & _
            ", [" & FieldNamefldSalePostcode & "] = @fldSalePostcode, [" & FieldNamefldSaleComplete & "] = @fldSaleComplete, [" & FieldNamefldSaleInTender & "] = @fldSaleInTender, [" & FieldNamefldSaleTaxTotal & "] = @fldSaleTaxTotal" & _
          " WHERE [" & FieldNamefldSaleID & "] = @fldSaleID"
        ' SqlCommand accepts Nothing for stTransaction and the command then runs outside any
        ' transaction, but SqlClient refuses to execute it if the connection has a pending local
        ' transaction that was not supplied here.
        Using scScommond As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
          ' CommandTimeout is in seconds, so an update blocked for more than five seconds, for
          ' example by another transaction's lock, fails with a timeout and is wrapped below.
          scScommond.CommandTimeout = 5
          ' drRow is read by column name, and the SqlDbType fixes how each value is sent: BigInt
          ' for IDs, Money for amounts, Bit for flags and VarChar for text. For example, an
          ' operator code must fit SmallInt (-32768 to 32767) or the conversion fails when the
          ' command executes.
          scScommond.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = drRow(FieldNamefldSaleID)
          scScommond.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = drRow(FieldNamefldSaleDateTime)
          scScommond.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
          scScommond.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerID)
          scScommond.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = drRow(FieldNamefldSaleMoneyReceived)
          scScommond.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountResonID)
          scScommond.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountTypeID)
          scScommond.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = drRow(FieldNamefldSaleDiscount)
          scScommond.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleInvoiceNumber)
          scScommond.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = drRow(FieldNamefldSaleMarkDown)
          scScommond.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleComputerName)
          scScommond.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = drRow(FieldNamefldSaledHold)
          scScommond.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleHoldComment)
          scScommond.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
          scScommond.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = drRow(FieldNamefldSaleGrandTotalEx)
          scScommond.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = drRow(FieldNamefldSalePostcode)
          scScommond.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = drRow(FieldNamefldSaleComplete)
          scScommond.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleInTender)
          scScommond.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = drRow(FieldNamefldSaleTaxTotal)
          ' The affected-row count is discarded, so an update whose fldSaleID matches no row
          ' completes without any error.
          scScommond.ExecuteNonQuery()
        End Using
      Catch thex As Threading.ThreadAbortException
        otot.Exception(thex)
        Throw
      Catch ex As Exception
        otot.Exception(ex)
        ' Wrapping adds the method and table name to the message, while InnerException keeps the
        ' SqlException or other original error for callers that need its details.
        Throw New ApplicationException("clsDbSALES.Update: Error updating record in table ""SALES"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  'Supply an Open SQL Connection and Transaction to this to save the record using that transaction.
  'A currently open SQL Connection must be supplied, but a transaction object may be omitted.
  Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                           ByVal stTransaction As SqlTransaction, _
                           ByVal lngfldSaleID As Int64, _
                           ByVal ParamArray aspParams() As SqlParameter)
    ' Updates only the columns named by the caller's parameters and leaves the rest of the stored
    ' row as it was.
    Using otot As New TraceObject
      Dim strSQL As String
      ' Collects one "[column] = @name" fragment per parameter, in the order passed, to form the
      ' SET list.
      Dim strEqualsParameters As New List(Of String)
      Try
        'Add each field to the SQL UPDATE string for the named parameters.
        For Each spParam As SqlParameter In aspParams
          'Check the parameter name
          If Not spParam.ParameterName.StartsWith("@") Then
            ' This is thrown inside Try, so the general handler below wraps it a second time, and
            ' callers see an ApplicationException whose InnerException carries this message.
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If

          'Add it to the list
          strEqualsParameters.Add("[" & spParam.ParameterName.TrimStart(New Char() {"@"c}) & "] = " & spParam.ParameterName)
        Next

        ' The column name is the parameter name with every leading '@' removed, so
        ' "@fldSaleComplete" yields "[fldSaleComplete] = @fldSaleComplete", and two parameters
        ' join as "[a] = @a, [b] = @b". With no parameters the SET list is empty, SQL Server
        ' rejects the statement and the error arrives wrapped. The key column is the literal
        ' fldSaleID, not the FieldName constant used by the full-row overload.
        strSQL = "UPDATE [SALES] SET " & String.Join(", ", strEqualsParameters.ToArray) & " WHERE [fldSaleID] = @fldSaleID"
        Using scScommond As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
          scScommond.CommandTimeout = 5
          ' The key is added under the fixed name @fldSaleID and stays out of the SET list unless
          ' one of the caller's parameters also carries that name.
          scScommond.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID
          ' AddRange attaches the caller's own SqlParameter objects, so the names, types and
          ' values bound are exactly those the caller built.
          scScommond.Parameters.AddRange(aspParams)
          scScommond.ExecuteNonQuery()
        End Using
      Catch thex As Threading.ThreadAbortException
        otot.Exception(thex)
        Throw
      Catch ex As Exception
        otot.Exception(ex)
        Throw New ApplicationException("clsDbSALES.Update: Error updating record in table ""SALES"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

#End Region

#Region "GetDataRow Methods"

  ''' <summary>
  ''' Returns the first row the server sends for an unfiltered SELECT, or Nothing when SALES is
  ''' empty. With no ORDER BY, SQL does not fix which row comes first, and the whole table is read
  ''' to obtain that one row.
  ''' </summary>
  Friend Shared Function GetDataRow() As clsDrSALES
    Using otot As New TraceObject
      Dim drReturn As clsDrSALES = Nothing

      Try
        Dim strSQL As String = _
          "SELECT [fldSaleID]" & _
          ", [fldSaleDateTime]" & _
          ", [fldOperatorCode]" & _
          ", [fldCustomerID]" & _
          ", [fldSaleMoneyReceived]" & _
          ", [fldDiscountResonID]" & _
          ", [fldDiscountTypeID]" & _
          ", [fldSaleDiscount]" & _
          ", [fldSaleInvoiceNumber]" & _
          ", [fldSaleMarkDown]" & _
          ", [fldSaleComputerName]" & _
          ", [fldSaledHold]" & _
          ", [fldSaleHoldComment]" & _
          ", [fldSalesShiftID]" & _
          ", [fldSaleGrandTotalEx]" & _
          ", [fldSalePostcode]" & _
          ", [fldSaleComplete]" & _
          ", [fldSaleInTender]" & _
          ", [fldSaleTaxTotal]" & _
          " FROM [SALES]"
        ' Each read opens a new connection from g_strConnectionString instead of taking one from
        ' the caller, unlike Update.
        Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scAdapter As SqlCommand = New SqlCommand(strSQL, scConnection)
            scAdapter.CommandTimeout = 5
            ' The connection is already open, so Fill leaves it open, and the explicit Close below
            ' ends it.
            Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scAdapter)
              Using dtDb As New clsDtSALES
                sdaAdapter.Fill(dtDb)
                ' An empty result leaves drReturn as Nothing, which callers must test for rather
                ' than expect an exception.
                If (dtDb.Rows.Count > 0) Then
                  ' The returned row still refers to dtDb as its Table after the Using block
                  ' disposes dtDb.
                  drReturn = dtDb.Rows(0)
                End If
              End Using
            End Using
          End Using
          ' Close runs only on success; if Fill throws, the Using block's Dispose still closes the
          ' connection.
          scConnection.Close()
        End Using
      Catch thex As Threading.ThreadAbortException
        otot.Exception(thex)
        Throw
      Catch ex As Exception
        otot.Exception(ex)
        Throw New ApplicationException("clsDbSALES.GetDataRow: Error retrieving data from table ""SALES"": " & ex.Message, ex)
      End Try

      ' The Return sits outside Try and is reached only when no exception escaped, because every
      ' failure leaves through one of the rethrows.
      Return drReturn
    End Using
  End Function

  ''' <summary>
  ''' Filters by exact equality on every parameter, joined with AND, and returns the first matching
  ''' row or Nothing. Called with no parameters, it runs the same unfiltered query as the
  ''' parameterless overload.
  ''' </summary>
  Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrSALES
    Using otot As New TraceObject
      Dim drReturn As clsDrSALES = Nothing

      Try
        Dim strSQL As String
        Dim strWhere As New List(Of String)

        strSQL = _
          "SELECT [fldSaleID]" & _
          ", [fldSaleDateTime]" & _
          ", [fldOperatorCode]" & _
          ", [fldCustomerID]" & _
          ", [fldSaleMoneyReceived]" & _
          ", [fldDiscountResonID]" & _
          ", [fldDiscountTypeID]" & _
          ", [fldSaleDiscount]" & _
          ", [fldSaleInvoiceNumber]" & _
          ", [fldSaleMarkDown]" & _
          ", [fldSaleComputerName]" & _
          ", [fldSaledHold]" & _
          ", [fldSaleHoldComment]" & _
          ", [fldSalesShiftID]" & _
          ", [fldSaleGrandTotalEx]" & _
          ", [fldSalePostcode]" & _
          ", [fldSaleComplete]" & _
          ", [fldSaleInTender]" & _
          ", [fldSaleTaxTotal]" & _
          " FROM [SALES]"
        ' Each parameter must be named "@column"; the name doubles as the column to filter, so the
        ' parameter set both chooses the filter and binds its values.
        For Each spParam As SqlParameter In aspParams
          'Check the parameter name
          If Not spParam.ParameterName.StartsWith("@") Then
            ' This is thrown within Try, so it reaches the caller wrapped in a second
            ' ApplicationException.
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If

          'Add it to the list
          strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
        Next

        'Add the WHERE clauses to the SQL statement.
        If (strWhere.Count > 0) Then
          ' Trim removes '@' from both ends of the name, so "@fldCustomerID" becomes
          ' "[fldCustomerID] = @fldCustomerID", and two parameters give "WHERE [fldCustomerID] =
          ' @fldCustomerID AND [fldSalesShiftID] = @fldSalesShiftID". A parameter whose value is
          ' DBNull matches no row, because "= NULL" is never true under SQL Server's default
          ' ANSI_NULLS setting.
          strSQL &= " WHERE " & String.Join(" AND ", strWhere.ToArray)
        End If

        Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scAdapter As SqlCommand = New SqlCommand(strSQL, scConnection)
            scAdapter.CommandTimeout = 5
            ' The same parameter objects whose names were written into the WHERE text are attached
            ' here, so each name in the clause has exactly one value to bind.
            scAdapter.Parameters.AddRange(aspParams)
            Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scAdapter)
              Using dtDb As New clsDtSALES
                sdaAdapter.Fill(dtDb)
                If (dtDb.Rows.Count > 0) Then
                  drReturn = dtDb.Rows(0)
                End If
              End Using
            End Using
          End Using
          scConnection.Close()
        End Using
      Catch thex As Threading.ThreadAbortException
        otot.Exception(thex)
        Throw
      Catch ex As Exception
        otot.Exception(ex)
        Throw New ApplicationException("clsDbSALES.GetDataRow: Error retrieving data from table ""SALES"": " & ex.Message, ex)
      End Try

      Return drReturn
    End Using
  End Function

  ''' <summary>
  ''' Works like the filtered GetDataRow, but each parameter whose Value is a String is compared
  ''' with LIKE, so the caller supplies any wildcards. For example, a postcode value "AB1%" matches
  ''' every postcode starting with AB1. Non-string values, and a Value of Nothing, are compared with
  ''' "=".
  ''' </summary>
  Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDrSALES
    Using otot As New TraceObject
      Dim drReturn As clsDrSALES = Nothing

      Try
        Dim strSQL As String
        Dim strWhere As New List(Of String)

        strSQL = _
          "SELECT [fldSaleID]" & _
          ", [fldSaleDateTime]" & _
          ", [fldOperatorCode]" & _
          ", [fldCustomerID]" & _
          ", [fldSaleMoneyReceived]" & _
          ", [fldDiscountResonID]" & _
          ", [fldDiscountTypeID]" & _
          ", [fldSaleDiscount]" & _
          ", [fldSaleInvoiceNumber]" & _
          ", [fldSaleMarkDown]" & _
          ", [fldSaleComputerName]" & _
          ", [fldSaledHold]" & _
          ", [fldSaleHoldComment]" & _
          ", [fldSalesShiftID]" & _
          ", [fldSaleGrandTotalEx]" & _
          ", [fldSalePostcode]" & _
          ", [fldSaleComplete]" & _
          ", [fldSaleInTender]" & _
          ", [fldSaleTaxTotal]" & _
          " FROM [SALES]"
        For Each spParam As SqlParameter In aspParams
          'Check the parameter name
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If

          'Add it to the list
          If (TypeOf spParam.Value Is String) Then
            strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
          Else
            strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
          End If


        Next

        'Add the WHERE clauses to the SQL statement.
        If (strWhere.Count > 0) Then
          strSQL &= " WHERE " & String.Join(" AND ", strWhere.ToArray)
        End If

        Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scAdapter As SqlCommand = New SqlCommand(strSQL, scConnection)
            scAdapter.CommandTimeout = 5
            scAdapter.Parameters.AddRange(aspParams)
            Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scAdapter)
              Using dtDb As New clsDtSALES
                sdaAdapter.Fill(dtDb)
                If (dtDb.Rows.Count > 0) Then
                  drReturn = dtDb.Rows(0)
                End If
              End Using
            End Using
          End Using
          scConnection.Close()
        End Using
      Catch thex As Threading.ThreadAbortException
        otot.Exception(thex)
        Throw
      Catch ex As Exception
        otot.Exception(ex)
        Throw New ApplicationException("clsDbSALES.GetDataRow: Error retrieving data from table ""SALES"": " & ex.Message, ex)
      End Try

      Return drReturn
    End Using
  End Function

  ''' <summary>
  ''' Looks up one sale by its key and returns Nothing when no row has that fldSaleID.
  ''' </summary>
  Friend Shared Function GetDataRow(ByVal lngfldSaleID As Int64) As clsDrSALES
    Using otot As New TraceObject
      Dim drReturn As clsDrSALES = Nothing

      Try
        ' Because this is declared Const, FieldNamefldSaleID must itself be a compile-time
        ' constant for the line to compile. The literal column list must stay in step with the
        ' FieldName constants used by Update.
        Const strSQL As String = _
          "SELECT [fldSaleID]" & _
          ", [fldSaleDateTime]" & _
          ", [fldOperatorCode]" & _
          ", [fldCustomerID]" & _
          ", [fldSaleMoneyReceived]" & _
          ", [fldDiscountResonID]" & _
          ", [fldDiscountTypeID]" & _
          ", [fldSaleDiscount]" & _
          ", [fldSaleInvoiceNumber]" & _
          ", [fldSaleMarkDown]" & _
          ", [fldSaleComputerName]" & _
          ", [fldSaledHold]" & _
          ", [fldSaleHoldComment]" & _
          ", [fldSalesShiftID]" & _
          ", [fldSaleGrandTotalEx]" & _
          ", [fldSalePostcode]" & _
          ", [fldSaleComplete]" & _
          ", [fldSaleInTender]" & _
          ", [fldSaleTaxTotal]" & _
          " FROM [SALES]" & _
          " WHERE [" & FieldNamefldSaleID & "] = @fldSaleID"
        Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scAdapter As SqlCommand = New SqlCommand(strSQL, scConnection)
            scAdapter.CommandTimeout = 5
            ' AddWithValue infers BigInt from the Int64 argument, matching the explicit BigInt
            ' used for the same column in Update.
            scAdapter.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
            Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scAdapter)
              Using dtDb As New clsDtSALES
                sdaAdapter.Fill(dtDb)
                If (dtDb.Rows.Count > 0) Then
                  drReturn = dtDb.Rows(0)
                End If
              End Using
            End Using
          End Using
          scConnection.Close()
        End Using
      Catch thex As Threading.ThreadAbortException
        otot.Exception(thex)
        Throw
      Catch ex As Exception
        otot.Exception(ex)
        Throw New ApplicationException("clsDbSALES.GetDataRow: Error retrieving data from table ""SALES"": " & ex.Message, ex)
      End Try

      Return drReturn
    End Using
  End Function
#End Region

#Region "GetDataTable Methods"

  ''' <summary>
  ''' Returns every row of SALES in whatever order the server sends. On success the result is a
  ''' filled clsDtSALES, which is empty but never Nothing when the table has no rows.
  ''' </summary>
  Friend Shared Function GetDataTable() As clsDtSALES
    Using otot As New TraceObject
      Dim dtDb As clsDtSALES
      Try
        Const strSQL As String = _
          "SELECT [fldSaleID]" & _
          ", [fldSaleDateTime]" & _
          ", [fldOperatorCode]" & _
          ", [fldCustomerID]" & _
          ", [fldSaleMoneyReceived]" & _
          ", [fldDiscountResonID]" & _
          ", [fldDiscountTypeID]" & _
          ", [fldSaleDiscount]" & _
          ", [fldSaleInvoiceNumber]" & _
          ", [fldSaleMarkDown]" & _
          ", [fldSaleComputerName]" & _
          ", [fldSaledHold]" & _
          ", [fldSaleHoldComment]" & _
          ", [fldSalesShiftID]" & _
          ", [fldSaleGrandTotalEx]" & _
          ", [fldSalePostcode]" & _
          ", [fldSaleComplete]" & _
          ", [fldSaleInTender]" & _
          ", [fldSaleTaxTotal]" & _
          " FROM [SALES]"
        Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scAdapter As SqlCommand = New SqlCommand(strSQL, scConnection)
            scAdapter.CommandTimeout = 5
            Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scAdapter)
              ' Unlike in GetDataRow, no Using wraps this table, so it survives the adapter's
              ' disposal and disposing it is left to the caller.
              dtDb = New clsDtSALES
              sdaAdapter.Fill(dtDb)
            End Using
          End Using
          scConnection.Close()
        End Using
      Catch thex As Threading.ThreadAbortException
        otot.Exception(thex)
        Throw
      Catch ex As Exception
        otot.Exception(ex)
        Throw New ApplicationException("clsDbSALES.GetDataTable: Error retrieving data from table ""SALES"": " & ex.Message, ex)
      End Try

      ' dtDb is always assigned by this point, because every path that skips the assignment leaves
      ' through a Throw.
      Return dtDb
    End Using
  End Function

  ''' <summary>
  ''' Works like GetDataTable but sorts by strOrderBy, which CheckOrderBy vets before it is spliced
  ''' into the SQL. For example, "fldSaleDateTime DESC" yields "... FROM [SALES] ORDER BY
  ''' fldSaleDateTime DESC".
  ''' </summary>
  Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtSALES
    Using otot As New TraceObject
      Dim dtDb As clsDtSALES
      Try
        ' CheckOrderBy runs while this string is built, inside Try, so a rejected sort reaches the
        ' caller as an ApplicationException wrapped in another.
        Dim strSQL As String = _
          "SELECT [fldSaleID]" & _
          ", [fldSaleDateTime]" & _
          ", [fldOperatorCode]" & _
          ", [fldCustomerID]" & _
          ", [fldSaleMoneyReceived]" & _
          ", [fldDiscountResonID]" & _
          ", [fldDiscountTypeID]" & _
          ", [fldSaleDiscount]" & _
          ", [fldSaleInvoiceNumber]" & _
          ", [fldSaleMarkDown]" & _
          ", [fldSaleComputerName]" & _
          ", [fldSaledHold]" & _
          ", [fldSaleHoldComment]" & _
          ", [fldSalesShiftID]" & _
          ", [fldSaleGrandTotalEx]" & _
          ", [fldSalePostcode]" & _
          ", [fldSaleComplete]" & _
          ", [fldSaleInTender]" & _
          ", [fldSaleTaxTotal]" & _
          " FROM [SALES]" & _
          " ORDER BY " & CheckOrderBy(strOrderBy)
        Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scAdapter As SqlCommand = New SqlCommand(strSQL, scConnection)
            scAdapter.CommandTimeout = 5
            Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scAdapter)
              dtDb = New clsDtSALES
              sdaAdapter.Fill(dtDb)
            End Using
          End Using
          scConnection.Close()
        End Using
      Catch thex As Threading.ThreadAbortException
        otot.Exception(thex)
        Throw
      Catch ex As Exception
        otot.Exception(ex)
        Throw New ApplicationException("clsDbSALES.GetDataTable: Error retrieving data from table ""SALES"": " & ex.Message, ex)
      End Try

      Return dtDb
    End Using
  End Function

  Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDtSALES
    Using otot As New TraceObject
      Dim dtDb As clsDtSALES
      Try
        Dim strSQL As String
        Dim strWhere As New List(Of String)

        strSQL = _
          "SELECT [fldSaleID]" & _
          ", [fldSaleDateTime]" & _
          ", [fldOperatorCode]" & _
          ", [fldCustomerID]" & _
          ", [fldSaleMoneyReceived]" & _
          ", [fldDiscountResonID]" & _
          ", [fldDiscountTypeID]" & _
          ", [fldSaleDiscount]" & _
          ", [fldSaleInvoiceNumber]" & _
          ", [fldSaleMarkDown]" & _
          ", [fldSaleComputerName]" & _
          ", [fldSaledHold]" & _
          ", [fldSaleHoldComment]" & _
          ", [fldSalesShiftID]" & _
          ", [fldSaleGrandTotalEx]" & _
          ", [fldSalePostcode]" & _
          ", [fldSaleComplete]" & _
          ", [fldSaleInTender]" & _
          ", [fldSaleTaxTotal]" & _
          " FROM [SALES]"
        For Each spParam As SqlParameter In aspParams
          'Check the parameter name
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If

          'Add it to the list
          strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
        Next

        'Add the WHERE clauses to the SQL statement.
        If (strWhere.Count > 0) Then
          strSQL &= " WHERE " & String.Join(" AND ", strWhere.ToArray)
        End If

        Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scAdapter As SqlCommand = New SqlCommand(strSQL, scConnection)
            scAdapter.CommandTimeout = 5
            ' The parameters are attached after the WHERE text is built, so each bracketed column
            ' in the clause is bound to the caller's value of the same name.
            scAdapter.Parameters.AddRange(aspParams)
            Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scAdapter)
              dtDb = New clsDtSALES
              sdaAdapter.Fill(dtDb)
            End Using
          End Using
          scConnection.Close()
        End Using
      Catch thex As Threading.ThreadAbortException
        otot.Exception(thex)
        Throw
      Catch ex As Exception
        otot.Exception(ex)
        Throw New ApplicationException("clsDbSALES.GetDataTable: Error retrieving data from table ""SALES"": " & ex.Message, ex)
      End Try

      Return dtDb
    End Using
  End Function

  Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtSALES
    Using otot As New TraceObject
      Dim dtDb As clsDtSALES
      Try
        Dim strSQL As String
        Dim strWhere As New List(Of String)

        strSQL = _
          "SELECT [fldSaleID]" & _
          ", [fldSaleDateTime]" & _
          ", [fldOperatorCode]" & _
          ", [fldCustomerID]" & _
          ", [fldSaleMoneyReceived]" & _
          ", [fldDiscountResonID]" & _
          ", [fldDiscountTypeID]" & _
          ", [fldSaleDiscount]" & _
          ", [fldSaleInvoiceNumber]" & _
          ", [fldSaleMarkDown]" & _
          ", [fldSaleComputerName]" & _
          ", [fldSaledHold]" & _
          ", [fldSaleHoldComment]" & _
          ", [fldSalesShiftID]" & _
          ", [fldSaleGrandTotalEx]" & _
          ", [fldSalePostcode]" & _
          ", [fldSaleComplete]" & _
          ", [fldSaleInTender]" & _
          ", [fldSaleTaxTotal]" & _
          " FROM [SALES]"
        For Each spParam As SqlParameter In aspParams
          'Check the parameter name
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If

          'Add it to the list
          strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
        Next

        'Add the WHERE clauses to the SQL statement.
        If (strWhere.Count > 0) Then
          strSQL &= " WHERE " & String.Join(" AND ", strWhere.ToArray)
        End If

        'Add the order by SQL
        strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

        Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scAdapter As SqlCommand = New SqlCommand(strSQL, scConnection)
            scAdapter.CommandTimeout = 5
            scAdapter.Parameters.AddRange(aspParams)
            Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scAdapter)
              dtDb = New clsDtSALES
              sdaAdapter.Fill(dtDb)
            End Using
          End Using
          scConnection.Close()
        End Using
      Catch thex As Threading.ThreadAbortException
        otot.Exception(thex)
        Throw
      Catch ex As Exception
        otot.Exception(ex)
        Throw New ApplicationException("clsDbSALES.GetDataTable: Error retrieving data from table ""SALES"": " & ex.Message, ex)
      End Try

      Return dtDb
    End Using
  End Function

  'Only column names, brackets, dots, commas and spaces (with ASC/DESC) may be used to sort.
  Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
    ' Only a comma-separated list of column names, each plain or bracketed, optionally dotted and
    ' followed by ASC or DESC, passes. So "[fldSaleDateTime] DESC, fldSaleID" is accepted, and
    ' any text with a quote, semicolon, hyphen, parenthesis or further word is rejected. Column names are not checked against the table, so an
    ' unknown one fails in SQL Server. Nothing and an empty string also pass, but they leave ORDER
    ' BY with no column and the query fails.
    If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
      ' The IsNot Nothing guard keeps Regex.IsMatch from being called with Nothing, which would
      ' throw ArgumentNullException. This exception goes to the calling method, whose general
      ' handler wraps it.
      Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
    End If
    ' The text is returned unchanged, with no trimming or quoting added, so the ORDER BY holds
    ' exactly what the caller passed.
    Return strOrderBy
  End Function


#End Region


End Class
