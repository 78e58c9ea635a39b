' Reads and updates rows of the SaleProductRefunds table, which has four columns:
' SaleProductRefundID as the key, SaleID, SaleProductID and RefundReason. Update overloads write
' the non-key columns of the row with a given key. The GetDataRow and GetDataTable families read
' all four columns into the typed table clsDtSaleProductRefunds and its row type. Overloads
' without a connection open their own from g_strConnectionString, while those taking a connection,
' and optionally a transaction, leave its lifetime to the caller. ParamArray variants build their
' SET or WHERE lists from the SqlParameter names, so each name must be "@" plus a column name.
Imports GalneVan.clsDbSaleProductRefunds
Imports GalneVan.clsDbSaleProductRefunds.clsDrSaleProductRefunds
Imports GalneVan.clsDbSaleProductRefunds.clsDtSaleProductRefunds

Partial Public NotInheritable Class clsDbSaleProductRefunds
#Region "Field name constants"

#End Region
#Region "Update Row"
    Friend Shared Sub Update(ByVal intSaleProductRefundID As Integer,
                ByVal ParamArray aspParams() As SqlClient.SqlParameter)
      Using tt As New modPerformance.TraceObject
        Try
          Dim strSQL As String
          Dim Params As New List(Of String)
          For Each spParam In aspParams
            ' Names are checked before any SQL is built because the name minus its "@" becomes the
            ' column. A name like "SaleID" is rejected here, and the outer catch then wraps that
            ' error again.
            If Not spParam.ParameterName.StartsWith("@") Then
              Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
            End If
            Params.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
          Next
          ' With no parameters the SET list is empty, so the server rejects the statement and the
          ' caller sees the wrapped ApplicationException.
          strSQL = "UPDATE [SaleProductRefunds] SET " & String.Join(", ", Params.ToArray()) & " WHERE [SaleProductRefundID] = @SaleProductRefundID"
          Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
            scConnection.Open()
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection)
              ' Each command gets a 60-second timeout instead of ADO.NET's 30-second default.
              cmdDB.CommandTimeout = 60
              cmdDB.Parameters.Add("@SaleProductRefundID", SqlDbType.Int).Value = intSaleProductRefundID
              ' The caller's SqlParameter objects are attached directly, and ADO.NET allows a
              ' parameter in only one parameter collection, so callers pass fresh objects for each
              ' call.
              cmdDB.Parameters.AddRange(aspParams)
              cmdDB.ExecuteNonQuery()
            End Using
            scConnection.Close()
          End Using
        Catch ex As Threading.ThreadAbortException
          ' Thread aborts go to the trace object and are rethrown with a bare Throw, so they keep
          ' their type instead of being wrapped like other errors.
          tt.Exception(ex)
          Throw
        Catch ex As Exception
          tt.Exception(ex)
          ' The wrapper adds the table name to the original message and keeps the original
          ' exception as InnerException.
          Throw New ApplicationException("clsDbSaleProductRefunds.Update: Error updating record in table """ & "SaleProductRefunds" & """: " & ex.Message, ex)
        End Try
      End Using
    End Sub
    ''' <summary>
    ''' Runs on the caller's connection, which must already be open and is neither opened nor closed
    ''' here. All three non-key columns are set from the arguments. If no row has the key, zero rows
    ''' are affected and no error is raised.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection,
                ByVal intSaleProductRefundID As Integer, ByVal intSaleID As Integer, ByVal intSaleProductID As Integer, ByVal strRefundReason As String)
      Using tt As New modPerformance.TraceObject
        Try
          Dim strSQL As String = "UPDATE [SaleProductRefunds] SET [SaleID] = @SaleID, [SaleProductID] = @SaleProductID, [RefundReason] = @RefundReason WHERE [SaleProductRefundID] = @SaleProductRefundID"
          Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection)
            cmdDB.CommandTimeout = 60
            cmdDB.Parameters.Add("@SaleProductRefundID", SqlDbType.Int).Value = intSaleProductRefundID
            cmdDB.Parameters.Add("@SaleID", SqlDbType.Int).Value = intSaleID
            cmdDB.Parameters.Add("@SaleProductID", SqlDbType.Int).Value = intSaleProductID
            ' No size is given, so ADO.NET takes it from the length of the string value.
            cmdDB.Parameters.Add("@RefundReason", SqlDbType.NVarChar).Value = strRefundReason
            cmdDB.ExecuteNonQuery()
          End Using
        Catch ex As Threading.ThreadAbortException
          tt.Exception(ex)
          Throw
        Catch ex As Exception
          tt.Exception(ex)
          Throw New ApplicationException("clsDbSaleProductRefunds.Update: Error updating record in table """ & "SaleProductRefunds" & """: " & ex.Message, ex)
        End Try
      End Using
    End Sub
    ''' <summary>
    ''' Same statement as the argument-based overload, but every value, including the key, is read
    ''' from drRow by column name. The row must therefore carry the ID of the record to change, and
    ''' a DBNull column value is written as NULL.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal drRow As clsDrSaleProductRefunds)
      Using tt As New modPerformance.TraceObject
        Try
          Dim strSQL As String = "UPDATE [SaleProductRefunds] SET [SaleID] = @SaleID, [SaleProductID] = @SaleProductID, [RefundReason] = @RefundReason WHERE [SaleProductRefundID] = @SaleProductRefundID"
          Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection)
            cmdDB.CommandTimeout = 60
            cmdDB.Parameters.Add("@SaleProductRefundID", SqlDbType.Int).Value = drRow(FieldNameSaleProductRefundID)
            cmdDB.Parameters.Add("@SaleID", SqlDbType.Int).Value = drRow(FieldNameSaleID)
            cmdDB.Parameters.Add("@SaleProductID", SqlDbType.Int).Value = drRow(FieldNameSaleProductID)
            cmdDB.Parameters.Add("@RefundReason", SqlDbType.NVarChar).Value = drRow(FieldNameRefundReason)
            cmdDB.ExecuteNonQuery()
          End Using
        Catch ex As Threading.ThreadAbortException
          tt.Exception(ex)
          Throw
        Catch ex As Exception
          tt.Exception(ex)
          Throw New ApplicationException("clsDbSaleProductRefunds.Update: Error updating record in table """ & "SaleProductRefunds" & """: " & ex.Message, ex)
        End Try
      End Using
    End Sub

    ''' <summary>
    ''' Partial update on the caller's open connection, using the same SET-list construction as the
    ''' self-connecting overload but without opening or closing anything.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection,
                ByVal intSaleProductRefundID As Integer,
                ByVal ParamArray aspParams() As SqlClient.SqlParameter)
      Using tt As New modPerformance.TraceObject
        Try
          Dim strSQL As String
          Dim Params As New List(Of String)
          For Each spParam In aspParams
            If Not spParam.ParameterName.StartsWith("@") Then
              Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
            End If
            Params.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
          Next
          strSQL = "UPDATE [SaleProductRefunds] SET " & String.Join(", ", Params.ToArray()) & " WHERE [SaleProductRefundID] = @SaleProductRefundID"
          Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection)
            cmdDB.CommandTimeout = 60
            cmdDB.Parameters.Add("@SaleProductRefundID", SqlDbType.Int).Value = intSaleProductRefundID
            cmdDB.Parameters.AddRange(aspParams)
            cmdDB.ExecuteNonQuery()
          End Using
        Catch ex As Threading.ThreadAbortException
          tt.Exception(ex)
          Throw
        Catch ex As Exception
          tt.Exception(ex)
          Throw New ApplicationException("clsDbSaleProductRefunds.Update: Error updating record in table """ & "SaleProductRefunds" & """: " & ex.Message, ex)
        End Try
      End Using
    End Sub
    ''' <summary>
    ''' Full update that runs inside the caller's transaction on the caller's connection.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction,
                ByVal intSaleProductRefundID As Integer, ByVal intSaleID As Integer, ByVal intSaleProductID As Integer, ByVal strRefundReason As String)
      Using tt As New modPerformance.TraceObject
        Try
          Dim strSQL As String = "UPDATE [SaleProductRefunds] SET [SaleID] = @SaleID, [SaleProductID] = @SaleProductID, [RefundReason] = @RefundReason WHERE [SaleProductRefundID] = @SaleProductRefundID"
          ' Passing stTransaction enlists the command, so the change commits or rolls back with
          ' the caller's work. SqlClient requires this whenever the connection has a pending local
          ' transaction.
          Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            cmdDB.CommandTimeout = 60
            cmdDB.Parameters.Add("@SaleProductRefundID", SqlDbType.Int).Value = intSaleProductRefundID
            cmdDB.Parameters.Add("@SaleID", SqlDbType.Int).Value = intSaleID
            cmdDB.Parameters.Add("@SaleProductID", SqlDbType.Int).Value = intSaleProductID
            cmdDB.Parameters.Add("@RefundReason", SqlDbType.NVarChar).Value = strRefundReason
            cmdDB.ExecuteNonQuery()
          End Using
        Catch ex As Threading.ThreadAbortException
          tt.Exception(ex)
          Throw
        Catch ex As Exception
          tt.Exception(ex)
          Throw New ApplicationException("clsDbSaleProductRefunds.Update: Error updating record in table """ & "SaleProductRefunds" & """: " & ex.Message, ex)
        End Try
      End Using
    End Sub
    ''' <summary>
    ''' Row-based update inside the caller's transaction; the key and all three values come from
    ''' drRow.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal drRow As clsDrSaleProductRefunds)
      Using tt As New modPerformance.TraceObject
        Try
          Dim strSQL As String = "UPDATE [SaleProductRefunds] SET [SaleID] = @SaleID, [SaleProductID] = @SaleProductID, [RefundReason] = @RefundReason WHERE [SaleProductRefundID] = @SaleProductRefundID"
          Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            cmdDB.CommandTimeout = 60
            cmdDB.Parameters.Add("@SaleProductRefundID", SqlDbType.Int).Value = drRow(FieldNameSaleProductRefundID)
            cmdDB.Parameters.Add("@SaleID", SqlDbType.Int).Value = drRow(FieldNameSaleID)
            cmdDB.Parameters.Add("@SaleProductID", SqlDbType.Int).Value = drRow(FieldNameSaleProductID)
            cmdDB.Parameters.Add("@RefundReason", SqlDbType.NVarChar).Value = drRow(FieldNameRefundReason)
            cmdDB.ExecuteNonQuery()
          End Using
        Catch ex As Threading.ThreadAbortException
          tt.Exception(ex)
          Throw
        Catch ex As Exception
          tt.Exception(ex)
          Throw New ApplicationException("clsDbSaleProductRefunds.Update: Error updating record in table """ & "SaleProductRefunds" & """: " & ex.Message, ex)
        End Try
      End Using
    End Sub

    ''' <summary>
    ''' Partial update inside the caller's transaction, combining the parameter-built SET list with
    ''' stTransaction.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction,
                ByVal intSaleProductRefundID As Integer,
                ByVal ParamArray aspParams() As SqlClient.SqlParameter)
      Using tt As New modPerformance.TraceObject
        Try
          Dim strSQL As String
          Dim Params As New List(Of String)
          For Each spParam In aspParams
            If Not spParam.ParameterName.StartsWith("@") Then
              Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
            End If
            Params.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
          Next
          strSQL = "UPDATE [SaleProductRefunds] SET " & String.Join(", ", Params.ToArray()) & " WHERE [SaleProductRefundID] = @SaleProductRefundID"
          Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            cmdDB.CommandTimeout = 60
            cmdDB.Parameters.Add("@SaleProductRefundID", SqlDbType.Int).Value = intSaleProductRefundID
            cmdDB.Parameters.AddRange(aspParams)
            cmdDB.ExecuteNonQuery()
          End Using
        Catch ex As Threading.ThreadAbortException
          tt.Exception(ex)
          Throw
        Catch ex As Exception
          tt.Exception(ex)
          Throw New ApplicationException("clsDbSaleProductRefunds.Update: Error updating record in table """ & "SaleProductRefunds" & """: " & ex.Message, ex)
        End Try
      End Using
    End Sub
#End Region
#Region "Get Data Row"
    ''' <summary>
    ''' Loads the whole table but keeps only the first row, returning Nothing when the table is
    ''' empty. With no ORDER BY, the server decides which row comes first.
    ''' </summary>
    Friend Shared Function [GetDataRow]() As clsDrSaleProductRefunds
      Using tt As New modPerformance.TraceObject
        Dim drRow As clsDrSaleProductRefunds = Nothing
        Try
          Dim strSQL As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"
          Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
            scConnection.Open()
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection)
              cmdDB.CommandTimeout = 60
              Using sdaDB As New SqlClient.SqlDataAdapter(cmdDB)
                Using dtTable As New clsDtSaleProductRefunds()
                  sdaDB.Fill(dtTable)
                  ' The cast relies on clsDtSaleProductRefunds producing rows of the typed row
                  ' class.
                  If dtTable.Rows.Count > 0 Then drRow = DirectCast(dtTable.Rows(0), clsDrSaleProductRefunds)
                End Using
              End Using
            End Using
            scConnection.Close()
          End Using
        Catch ex As Threading.ThreadAbortException
          tt.Exception(ex)
          Throw
        Catch ex As Exception
          tt.Exception(ex)
          Throw New ApplicationException("clsDbSaleProductRefunds.GetDataRow: Error retrieving data from table """ & "SaleProductRefunds" & """: " & ex.Message, ex)
        End Try
        Return drRow
      End Using
    End Function
    Friend Shared Function [GetDataRow](ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrSaleProductRefunds
      Using tt As New modPerformance.TraceObject
        Dim drRow As clsDrSaleProductRefunds = Nothing
        Try
          Dim strSQL As String
          Dim Params As New List(Of String)
          strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"
          For Each spParam In aspParams
            If Not spParam.ParameterName.StartsWith("@") Then
              Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
            End If
            Params.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          Next
          ' The WHERE keyword is added only when at least one condition exists, so an empty
          ' parameter list still produces valid SQL.
          If Params.Count > 0 Then strSQL &= " WHERE " & Join(Params.ToArray(), " AND ")
          Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
            scConnection.Open()
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection)
              cmdDB.CommandTimeout = 60
              cmdDB.Parameters.AddRange(aspParams)
              Using sdaDB As New SqlClient.SqlDataAdapter(cmdDB)
                Using dtTable As New clsDtSaleProductRefunds()
                  sdaDB.Fill(dtTable)
                  If dtTable.Rows.Count > 0 Then drRow = DirectCast(dtTable.Rows(0), clsDrSaleProductRefunds)
                End Using
              End Using
            End Using
            scConnection.Close()
          End Using
        Catch ex As Threading.ThreadAbortException
          tt.Exception(ex)
          Throw
        Catch ex As Exception
          tt.Exception(ex)
          Throw New ApplicationException("clsDbSaleProductRefunds.GetDataRow: Error retrieving data from table """ & "SaleProductRefunds" & """: " & ex.Message, ex)
        End Try
        Return drRow
      End Using
    End Function
    ''' <summary>
    ''' Works like the filtered GetDataRow, except that parameters holding strings are compared with
    ''' LIKE, so the caller supplies any wildcards in the value. It returns the first match or
    ''' Nothing.
    ''' </summary>
    Friend Shared Function [GetDataRowLike](ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrSaleProductRefunds
      Using tt As New modPerformance.TraceObject
        Dim drRow As clsDrSaleProductRefunds = Nothing
        Try
          Dim strSQL As String
          Dim Params As New List(Of String)
          strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"
          For Each spParam In aspParams
            If Not spParam.ParameterName.StartsWith("@") Then
              Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
            End If
            ' @RefundReason = "Dam%" yields "[RefundReason] LIKE @RefundReason", which matches
            ' reasons starting with "Dam". @SaleID = 7 still yields "[SaleID] = @SaleID". A DBNull
            ' or Nothing value is not a String, so it takes the equality branch.
            If TypeOf spParam.Value Is String Then
              Params.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
            Else
              Params.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            End If
          Next
          If Params.Count > 0 Then strSQL &= " WHERE " & Join(Params.ToArray(), " AND ")
          Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
            scConnection.Open()
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection)
              cmdDB.CommandTimeout = 60
              cmdDB.Parameters.AddRange(aspParams)
              Using sdaDB As New SqlClient.SqlDataAdapter(cmdDB)
                Using dtTable As New clsDtSaleProductRefunds()
                  sdaDB.Fill(dtTable)
                  If dtTable.Rows.Count > 0 Then drRow = DirectCast(dtTable.Rows(0), clsDrSaleProductRefunds)
                End Using
              End Using
            End Using
            scConnection.Close()
          End Using
        Catch ex As Threading.ThreadAbortException
          tt.Exception(ex)
          Throw
        Catch ex As Exception
          tt.Exception(ex)
          Throw New ApplicationException("clsDbSaleProductRefunds.GetDataRow: Error retrieving data from table """ & "SaleProductRefunds" & """: " & ex.Message, ex)
        End Try
        Return drRow
      End Using
    End Function
    ''' <summary>
    ''' Keyed lookup that returns the matching row, or Nothing when no row has that ID.
    ''' </summary>
    Friend Shared Function [GetDataRow](ByVal intSaleProductRefundID As Integer) As clsDrSaleProductRefunds
      Using tt As New modPerformance.TraceObject
        Dim drRow As clsDrSaleProductRefunds = Nothing
        Try
          Dim strSQL As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds] WHERE [SaleProductRefundID] = @SaleProductRefundID"
          Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
            scConnection.Open()
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection)
              cmdDB.CommandTimeout = 60
              ' AddWithValue infers SqlDbType.Int from the Integer argument, matching the explicit
              ' type used by the Update overloads.
              cmdDB.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)
              Using sdaDB As New SqlClient.SqlDataAdapter(cmdDB)
                Using dtTable As New clsDtSaleProductRefunds()
                  sdaDB.Fill(dtTable)
                  If dtTable.Rows.Count > 0 Then drRow = DirectCast(dtTable.Rows(0), clsDrSaleProductRefunds)
                End Using
              End Using
            End Using
            scConnection.Close()
          End Using
        Catch ex As Threading.ThreadAbortException
          tt.Exception(ex)
          Throw
        Catch ex As Exception
          tt.Exception(ex)
          Throw New ApplicationException("clsDbSaleProductRefunds.GetDataRow: Error retrieving data from table """ & "SaleProductRefunds" & """: " & ex.Message, ex)
        End Try
        Return drRow
      End Using
    End Function

#End Region
#Region "Get Data Table"
    ''' <summary>
    ''' Returns every row, unsorted, in a new typed table. The table is not disposed here, so the
    ''' caller owns it.
    ''' </summary>
    Friend Shared Function [GetDataTable]() As clsDtSaleProductRefunds
      Using tt As New modPerformance.TraceObject
        Try
          Dim dtTable As clsDtSaleProductRefunds
          Dim strSQL As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"
          Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
            scConnection.Open()
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection)
              cmdDB.CommandTimeout = 60
              Using sdaDB As New SqlClient.SqlDataAdapter(cmdDB)
                dtTable = New clsDtSaleProductRefunds()
                sdaDB.Fill(dtTable)
              End Using
            End Using
            scConnection.Close()
          End Using
          Return dtTable
        Catch ex As Threading.ThreadAbortException
          tt.Exception(ex)
          Throw
        Catch ex As Exception
          tt.Exception(ex)
          Throw New ApplicationException("clsDbSaleProductRefunds.GetDataTable: Error retrieving data from table """ & "SaleProductRefunds" & """: " & ex.Message, ex)
        End Try
      End Using
    End Function
    ''' <summary>
    ''' Column names cannot be passed as SQL parameters, so strOrderBy is concatenated into the
    ''' statement only after IsValidOrderBy accepts it. A rejected expression raises
    ''' ArgumentException, which the outer catch wraps in ApplicationException.
    ''' </summary>
    Friend Shared Function [GetDataTableSort](ByVal strOrderBy As String) As clsDtSaleProductRefunds
      Using tt As New modPerformance.TraceObject
        Try
          Dim dtTable As clsDtSaleProductRefunds
          If Not IsValidOrderBy(strOrderBy) Then
            Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
          End If
          Dim strSQL As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds] ORDER BY " & strOrderBy
          Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
            scConnection.Open()
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection)
              cmdDB.CommandTimeout = 60
              Using sdaDB As New SqlClient.SqlDataAdapter(cmdDB)
                dtTable = New clsDtSaleProductRefunds()
                sdaDB.Fill(dtTable)
              End Using
            End Using
            scConnection.Close()
          End Using
          Return dtTable
        Catch ex As Threading.ThreadAbortException
          tt.Exception(ex)
          Throw
        Catch ex As Exception
          tt.Exception(ex)
          Throw New ApplicationException("clsDbSaleProductRefunds.GetDataTable: Error retrieving data from table """ & "SaleProductRefunds" & """: " & ex.Message, ex)
        End Try
      End Using
    End Function
    ''' <summary>
    ''' Accepts a comma-separated list in which each item is one of the four column names,
    ''' optionally in brackets, optionally followed by ASC or DESC, all case-insensitive. "[SaleID]
    ''' desc, RefundReason" passes. "SaleID DESC, " fails because its trailing empty item has no
    ''' tokens, "SaleID DESCENDING" fails on the direction, and a null or blank string fails at
    ''' once.
    ''' </summary>
    Private Shared Function IsValidOrderBy(ByVal strOrderBy As String) As Boolean
      If String.IsNullOrWhiteSpace(strOrderBy) Then Return False
      Dim astrColumns() As String = {FieldNameSaleProductRefundID, FieldNameSaleID, FieldNameSaleProductID, FieldNameRefundReason}
      For Each strPart As String In strOrderBy.Split(","c)
        Dim astrTokens() As String = strPart.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
        ' An item may be only a column or a column plus a direction. Zero tokens come from an
        ' empty item, and three or more mean extra words.
        If astrTokens.Length < 1 OrElse astrTokens.Length > 2 Then Return False
        ' Brackets are stripped only for the name comparison; the original item, brackets
        ' included, is what reaches the ORDER BY clause.
        Dim strColumn As String = astrTokens(0).Trim("["c, "]"c)
        If Not astrColumns.Contains(strColumn, StringComparer.OrdinalIgnoreCase) Then Return False
        If astrTokens.Length = 2 AndAlso Not astrTokens(1).Equals("ASC", StringComparison.OrdinalIgnoreCase) AndAlso Not astrTokens(1).Equals("DESC", StringComparison.OrdinalIgnoreCase) Then Return False
      Next
      Return True
    End Function
    ''' <summary>
    ''' Returns all rows whose columns equal every supplied parameter value, joined by AND, in a new
    ''' typed table the caller owns. With no parameters it returns the whole table.
    ''' </summary>
    Friend Shared Function [GetDataTable](ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSaleProductRefunds
      Using tt As New modPerformance.TraceObject
        Try
          Dim dtTable As clsDtSaleProductRefunds
          Dim strSQL As String
          Dim Params As New List(Of String)
          strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"
          For Each spParam In aspParams
            If Not spParam.ParameterName.StartsWith("@") Then
              Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
            End If
            Params.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          Next
          ' As in the filtered GetDataRow, WHERE is added only when there are conditions, so an
          ' empty filter returns every row rather than failing.
          If Params.Count > 0 Then strSQL &= " WHERE " & Join(Params.ToArray(), " AND ")
          Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
            scConnection.Open()
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection)
              cmdDB.CommandTimeout = 60
              cmdDB.Parameters.AddRange(aspParams)
              Using sdaDB As New SqlClient.SqlDataAdapter(cmdDB)
                dtTable = New clsDtSaleProductRefunds()
                sdaDB.Fill(dtTable)
              End Using
            End Using
            scConnection.Close()
          End Using
          Return dtTable
        Catch ex As Threading.ThreadAbortException
          tt.Exception(ex)
          Throw
        Catch ex As Exception
          tt.Exception(ex)
          Throw New ApplicationException("clsDbSaleProductRefunds.GetDataTable: Error retrieving data from table """ & "SaleProductRefunds" & """: " & ex.Message, ex)
        End Try
      End Using
    End Function

#End Region
End Class
