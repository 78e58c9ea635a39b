' Reads rows of the PosProductMenu table into the typed classes clsDsPosProductMenu,
' clsDtPosProductMenu and clsDrPosProductMenu. Every method selects the same eighteen columns.
' Methods that take SqlParameter arguments turn each one into a WHERE condition: the column is the
' parameter name without its '@', and the conditions are joined with AND. The Like variants
' compare string values with LIKE and other values with =. Row methods return the first filled row
' or Nothing, table methods return the whole filled table, and the Sort variants append a
' caller-given ORDER BY. Every method logs a failure to its trace object and rethrows it wrapped
' in an ApplicationException.
Imports System.Data.SqlClient


Partial Public NotInheritable Class clsDbPosProductMenu

#Region "Get Records"

   ''' <summary>
   ''' Fills a new typed DataSet with the rows matching every parameter, using LIKE for string
   ''' values and = for the rest. Unlike the other methods here, it builds the command without a
   ''' transaction. With SqlClient that means it cannot run on a connection that has a pending local
   ''' transaction; code inside a transaction should use GetDataTableLike instead.
   ''' </summary>
   Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, _
                                         ByVal ParamArray aspParams() As SqlParameter) As clsDsPosProductMenu

      ' The trace object wraps the whole method, so it is disposed on every exit, whether by
      ' Return or by exception. Each caught exception is passed to its Exception method before
      ' being rethrown or wrapped.
      Using toTrace As New modPerformance.TraceObject

         Const strSelect = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos]," & _
                           " [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText]," & _
                           " [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize]," & _
                           " [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor]," & _
                           " [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor]" & _
                           " FROM [PosProductMenu]"

         Try
            Dim strSQL As String
            Dim aryWhere As New List(Of String)

            strSQL = strSelect
            For Each spParam As SqlParameter In aspParams
               ' The column name is taken from the parameter name, so each parameter must be named
               ' "@Column". This check throws inside the Try, so the caller receives it wrapped a
               ' second time by the general catch below, with this message appended to the outer
               ' one.
               If Not spParam.ParameterName.StartsWith("@") Then _
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

               ' A string value selects LIKE, so the caller supplies any wildcards. For example,
               ' "@ProductMenuText" with value "Cola%" gives "[ProductMenuText] LIKE
               ' @ProductMenuText" and matches every text starting with Cola; without a % it
               ' matches only the whole text. Integer, Guid and DBNull values are not String and
               ' take the = branch.
               If TypeOf spParam.Value Is String Then
                  ' Trim strips '@' from both ends of the name, so "@ProductMenuPage" becomes the
                  ' column "[ProductMenuPage]" while the placeholder after LIKE keeps its '@'.
                  aryWhere.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] LIKE " & spParam.ParameterName)
               Else
                  aryWhere.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
               End If
            Next
            ' With no parameters the WHERE clause is omitted and every row of the table is read.
            ' Two parameters such as @ProductMenuPage (an Integer) and @ProductMenuText (a String)
            ' give " WHERE [ProductMenuPage] = @ProductMenuPage AND [ProductMenuText] LIKE
            ' @ProductMenuText".
            If aryWhere.Count > 0 Then
               strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
            End If

            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
               ' CommandTimeout is in seconds, so a query running longer than one minute fails and
               ' is reported through the general catch.
               scCommand.CommandTimeout = 60

               ' The caller's own SqlParameter objects are attached, so their names must match the
               ' placeholders just written into the SQL. The values travel as typed parameters,
               ' not as text inside the statement.
               scCommand.Parameters.AddRange(aspParams)
               Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                  Dim dsData As New clsDsPosProductMenu

                  ' The rows go into the DataSet's "PosProductMenu" table. SqlDataAdapter.Fill
                  ' opens a closed connection and closes it again afterwards, and leaves an
                  ' already open connection open.
                  daAdapter.Fill(dsData, "PosProductMenu")
                  Return dsData
               End Using
            End Using
         Catch tEx As Threading.ThreadAbortException
            ' ThreadAbortException is rethrown unchanged with Throw, so it keeps its type and
            ' stack trace instead of being wrapped like other errors.
            toTrace.Exception(tEx)
            Throw
         Catch ex As Exception
            ' All other failures, including the missing-'@' check, are wrapped in an
            ' ApplicationException. The wrapper prefixes the method and table to the original
            ' message and keeps the original as InnerException.
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbPosProductMenu.GetRecord: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
         End Try
      End Using
   End Function


   ''' <summary>
   ''' Reads the whole table inside the given transaction and returns its first row, or Nothing when
   ''' the table is empty. The query has no ORDER BY, so which row comes first is left to the
   ''' server.
   ''' </summary>
   Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, _
                                     ByVal stTransaction As SqlClient.SqlTransaction) As clsDrPosProductMenu

      Using toTrace As New modPerformance.TraceObject

         Dim drData As clsDrPosProductMenu = Nothing
         Const strSQL = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos]," & _
                        " [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText]," & _
                        " [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize]," & _
                        " [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor]," & _
                        " [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor]" & _
                        " FROM [PosProductMenu]"

         Try
            ' Passing stTransaction enlists the command in the caller's transaction. SqlClient
            ' requires this when the connection has a pending local transaction, and it lets the
            ' read see that transaction's uncommitted changes.
            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
               scCommand.CommandTimeout = 60

               Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                  Using dtData As New clsDtPosProductMenu
                     daAdapter.Fill(dtData)
                     ' The DirectCast holds because the typed table creates its rows as
                     ' clsDrPosProductMenu. Only row 0 is kept, even when more rows were filled.
                     If dtData.Rows.Count > 0 Then drData = DirectCast(dtData.Rows(0), clsDrPosProductMenu)
                  End Using
               End Using
            End Using
         Catch tEx As Threading.ThreadAbortException
            toTrace.Exception(tEx)
            Throw
         Catch ex As Exception
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbPosProductMenu.GetDataRow: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
         End Try

         ' drData is returned after the Try, so an empty result reaches the caller as Nothing
         ' rather than as an error.
         Return drData
      End Using
   End Function


   ''' <summary>
   ''' Returns the first row whose columns equal every parameter value. Strings are compared with =
   ''' here, so "Cola" matches only the exact text "Cola". With no parameters it behaves like the
   ''' overload without a filter.
   ''' </summary>
   Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, _
                                     ByVal stTransaction As SqlClient.SqlTransaction, _
                                     ByVal ParamArray aspParams() As SqlParameter) As clsDrPosProductMenu

      Using toTrace As New modPerformance.TraceObject

         Dim drData As clsDrPosProductMenu = Nothing
         Const strSelect = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos]," & _
                           " [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText]," & _
                           " [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize]," & _
                           " [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor]," & _
                           " [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor]" & _
                           " FROM [PosProductMenu]"

         Try
            Dim strSQL As String
            Dim aryWhere As New List(Of String)

            strSQL = strSelect
            For Each spParam As SqlParameter In aspParams
               ' The same naming rule as in GetRecordLike applies: a name without '@' throws
               ' inside the Try and reaches the caller wrapped twice.
               If Not spParam.ParameterName.StartsWith("@") Then _
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

               ' Every parameter becomes an equality test whatever its type. For example,
               ' "@ProductMenuPage" with value 2 gives "[ProductMenuPage] = @ProductMenuPage".
               aryWhere.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
            Next
            If aryWhere.Count > 0 Then
               strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
            End If

            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
               scCommand.CommandTimeout = 60

               ' The parameters are added after the SQL text is built, so each placeholder written
               ' into the WHERE clause has a matching value.
               scCommand.Parameters.AddRange(aspParams)
               Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                  Using dtData As New clsDtPosProductMenu
                     daAdapter.Fill(dtData)
                     ' Only the first matching row is returned. With several matches and no ORDER
                     ' BY, which one the caller gets is not fixed by the query.
                     If dtData.Rows.Count > 0 Then drData = DirectCast(dtData.Rows(0), clsDrPosProductMenu)
                  End Using
               End Using
            End Using
         Catch tEx As Threading.ThreadAbortException
            toTrace.Exception(tEx)
            Throw
         Catch ex As Exception
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbPosProductMenu.GetDataRow: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
         End Try


         Return drData
      End Using
   End Function


   Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection, _
                                         ByVal stTransaction As SqlClient.SqlTransaction, _
                                         ByVal ParamArray aspParams() As SqlParameter) As clsDrPosProductMenu

      Using toTrace As New modPerformance.TraceObject

         Dim drData As clsDrPosProductMenu = Nothing
         Const strSelect = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos]," & _
                           " [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText]," & _
                           " [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize]," & _
                           " [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor]," & _
                           " [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor]" & _
                           " FROM [PosProductMenu]"

         Try
            Dim strSQL As String
            Dim aryWhere As New List(Of String)

            strSQL = strSelect
            For Each spParam As SqlParameter In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then _
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

               ' A String value chooses LIKE, so the caller's wildcards in the value decide the
               ' match. All other value types fall to the equality branch.
               If TypeOf spParam.Value Is String Then
                  aryWhere.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] LIKE " & spParam.ParameterName)
               Else
                  aryWhere.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
               End If
            Next
            If aryWhere.Count > 0 Then
               strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
            End If

            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
               scCommand.CommandTimeout = 60

               scCommand.Parameters.AddRange(aspParams)
               Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                  Using dtData As New clsDtPosProductMenu
                     daAdapter.Fill(dtData)
                     ' As in the other row methods, Nothing is returned when no row matches, and
                     ' only the first of several matches is kept.
                     If dtData.Rows.Count > 0 Then drData = DirectCast(dtData.Rows(0), clsDrPosProductMenu)
                  End Using
               End Using
            End Using
         Catch tEx As Threading.ThreadAbortException
            toTrace.Exception(tEx)
            Throw
         Catch ex As Exception
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbPosProductMenu.GetDataRow: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
         End Try


         Return drData
      End Using
   End Function


   ''' <summary>
   ''' Looks up one row by its ProductMenuGuid inside the caller's transaction and returns Nothing
   ''' when no row has that value.
   ''' </summary>
   Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, _
                                     ByVal stTransaction As SqlClient.SqlTransaction, _
                                     ByVal guidProductMenuGuid As Guid) As clsDrPosProductMenu

      Using toTrace As New modPerformance.TraceObject

         Dim drData As clsDrPosProductMenu = Nothing
         Const strSelect = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos]," & _
                           " [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText]," & _
                           " [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize]," & _
                           " [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor]," & _
                           " [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor]" & _
                           " FROM [PosProductMenu]"

         ' The filter is fixed to one column and one placeholder, so this overload needs no name
         ' check or clause building.
         Const strWhere = " WHERE [ProductMenuGuid] = @ProductMenuGuid"

         Try
            Using scCommand As New SqlClient.SqlCommand(strSelect & strWhere, scConnection, stTransaction)
               scCommand.CommandTimeout = 60

               ' AddWithValue infers the SQL type from the .NET Guid, so the value is sent as a
               ' uniqueidentifier parameter.
               scCommand.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)

               Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                  Using dtData As New clsDtPosProductMenu
                     daAdapter.Fill(dtData)
                     ' If several rows shared the same ProductMenuGuid, only the first would be
                     ' returned.
                     If dtData.Rows.Count > 0 Then drData = DirectCast(dtData.Rows(0), clsDrPosProductMenu)
                  End Using
               End Using
            End Using
         Catch tEx As Threading.ThreadAbortException
            toTrace.Exception(tEx)
            Throw
         Catch ex As Exception
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbPosProductMenu.GetDataRow: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
         End Try

         Return drData
      End Using
   End Function

#End Region

#Region "Get DataTable"

   ''' <summary>
   ''' Returns every row of the table, read within the caller's transaction, in whatever order the
   ''' server produces.
   ''' </summary>
   Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, _
                                       ByVal stTransaction As SqlClient.SqlTransaction) As clsDtPosProductMenu

      Using toTrace As New modPerformance.TraceObject

         Const strSelect = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos]," & _
                           " [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText]," & _
                           " [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize]," & _
                           " [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor]," & _
                           " [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor]" & _
                           " FROM [PosProductMenu]"

         Try
            Using scCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
               scCommand.CommandTimeout = 60

               Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                  ' The table is created outside any Using because it is the return value. The
                  ' caller owns it after the command and adapter are disposed on Return.
                  Dim dtData As New clsDtPosProductMenu

                  daAdapter.Fill(dtData)
                  Return dtData
               End Using
            End Using
         Catch tEx As Threading.ThreadAbortException
            toTrace.Exception(tEx)
            Throw
         Catch ex As Exception
            ' The failure is logged, then wrapped with the GetDataTable prefix and the original
            ' exception kept as InnerException.
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbPosProductMenu.GetDataTable: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
         End Try
      End Using
   End Function


   ''' <summary>
   ''' Returns every row sorted by strOrderBy, read within the caller's transaction.
   ''' </summary>
   Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
                                           ByVal scConnection As SqlClient.SqlConnection, _
                                           ByVal stTransaction As SqlClient.SqlTransaction) As clsDtPosProductMenu

      Using toTrace As New modPerformance.TraceObject

         Const strSelect = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos]," & _
                           " [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText]," & _
                           " [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize]," & _
                           " [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor]," & _
                           " [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor]" & _
                           " FROM [PosProductMenu]"

         Try
            ' When strOrderBy is Nothing or empty, the clause becomes "ORDER BY (SELECT NULL)".
            ' This keeps the SQL valid while asking for no particular order.
            Dim strSQL As String

            ' strOrderBy is appended verbatim after ORDER BY, so it must be a valid
            ' sort list such as "[ProductMenuPage], [ProductMenuYPos]".
            strSQL = strSelect & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
               scCommand.CommandTimeout = 60

               Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                  Dim dtData As New clsDtPosProductMenu

                  ' Fill keeps the server's row order, so the returned table lists rows in the
                  ' requested sort.
                  daAdapter.Fill(dtData)
                  Return dtData
               End Using
            End Using
         Catch tEx As Threading.ThreadAbortException
            toTrace.Exception(tEx)
            Throw
         Catch ex As Exception
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbPosProductMenu.GetDataTable: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
         End Try
      End Using
   End Function


   ''' <summary>
   ''' Returns every row whose columns equal all the parameter values, using = for strings as well.
   ''' With no parameters it returns the whole table, like the overload above.
   ''' </summary>
   Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, _
                                       ByVal stTransaction As SqlClient.SqlTransaction, _
                                       ByVal ParamArray aspParams() As SqlParameter) As clsDtPosProductMenu

      Using toTrace As New modPerformance.TraceObject

         Const strSelect = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos]," & _
                           " [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText]," & _
                           " [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize]," & _
                           " [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor]," & _
                           " [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor]" & _
                           " FROM [PosProductMenu]"

         Try
            Dim strSQL As String
            Dim aryWhere As New List(Of String)

            strSQL = strSelect
            For Each spParam As SqlParameter In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then _
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

               ' The column name is the parameter name with its '@' trimmed, so
               ' "@ProductMenuParentGuid" filters on [ProductMenuParentGuid].
               aryWhere.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
            Next
            If aryWhere.Count > 0 Then
               strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
            End If

            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
               scCommand.CommandTimeout = 60

               ' The placeholders written above are filled from these same parameter objects, so
               ' each value is sent as a typed parameter.
               scCommand.Parameters.AddRange(aspParams)
               Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                  Dim dtData As New clsDtPosProductMenu

                  daAdapter.Fill(dtData)
                  Return dtData
               End Using
            End Using
         Catch tEx As Threading.ThreadAbortException
            toTrace.Exception(tEx)
            Throw
         Catch ex As Exception
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbPosProductMenu.GetDataTable: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
         End Try
      End Using
   End Function


   Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
                                           ByVal scConnection As SqlClient.SqlConnection, _
                                           ByVal stTransaction As SqlClient.SqlTransaction, _
                                           ByVal ParamArray aspParams() As SqlParameter) As clsDtPosProductMenu

      Using toTrace As New modPerformance.TraceObject

         Const strSelect = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos]," & _
                           " [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText]," & _
                           " [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize]," & _
                           " [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor]," & _
                           " [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor]" & _
                           " FROM [PosProductMenu]"

         Try
            Dim strSQL As String
            Dim aryWhere As New List(Of String)

            strSQL = strSelect
            For Each spParam As SqlParameter In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then _
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

               ' The same rule applies here: each parameter is compared with =, and the '@' is
               ' trimmed from its name to form the column.
               aryWhere.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
            Next
            If aryWhere.Count > 0 Then
               strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
            End If

            ' ORDER BY is appended only after the WHERE clause is complete, because SQL requires
            ' the filter to come before the sort. An empty strOrderBy again becomes "(SELECT
            ' NULL)". strOrderBy is inserted as text, not as a parameter, so it must be a valid
            ' sort list naming selected columns.
            strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
               scCommand.CommandTimeout = 60

               scCommand.Parameters.AddRange(aspParams)
               Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                  Dim dtData As New clsDtPosProductMenu

                  daAdapter.Fill(dtData)
                  Return dtData
               End Using
            End Using
         Catch tEx As Threading.ThreadAbortException
            toTrace.Exception(tEx)
            Throw
         Catch ex As Exception
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbPosProductMenu.GetDataTable: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
         End Try
      End Using
   End Function


   ''' <summary>
   ''' Returns all rows matching every parameter, with LIKE for string values and = for the rest,
   ''' inside the caller's transaction. It is the transaction-aware, DataTable-returning counterpart
   ''' of GetRecordLike.
   ''' </summary>
   Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, _
                                       ByVal stTransaction As SqlClient.SqlTransaction, _
                                       ByVal ParamArray aspParams() As SqlParameter) As clsDtPosProductMenu

      Using toTrace As New modPerformance.TraceObject

         Const strSelect = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos]," & _
                           " [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText]," & _
                           " [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize]," & _
                           " [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor]," & _
                           " [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor]" & _
                           " FROM [PosProductMenu]"

         Try
            Dim strSQL As String
            Dim aryWhere As New List(Of String)

            strSQL = strSelect
            For Each spParam As SqlParameter In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then _
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

               ' For example, "@ProductMenuText" = "%Cola%" matches any text containing Cola,
               ' while "@ProductMenuPage" = 3 matches page 3 exactly.
               If TypeOf spParam.Value Is String Then
                  aryWhere.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] LIKE " & spParam.ParameterName)
               Else
                  aryWhere.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
               End If
            Next
            ' With no parameters the statement has no WHERE clause and the whole table is
            ' returned.
            If aryWhere.Count > 0 Then
               strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
            End If

            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
               scCommand.CommandTimeout = 60

               scCommand.Parameters.AddRange(aspParams)
               Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                  Dim dtData As New clsDtPosProductMenu

                  daAdapter.Fill(dtData)
                  Return dtData
               End Using
            End Using
         Catch tEx As Threading.ThreadAbortException
            toTrace.Exception(tEx)
            Throw
         Catch ex As Exception
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbPosProductMenu.GetDataTable: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
         End Try
      End Using
   End Function


   Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, _
                                               ByVal scConnection As SqlClient.SqlConnection, _
                                               ByVal stTransaction As SqlClient.SqlTransaction, _
                                               ByVal ParamArray aspParams() As SqlParameter) As clsDtPosProductMenu

      Using toTrace As New modPerformance.TraceObject

         Const strSelect = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos]," & _
                           " [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText]," & _
                           " [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize]," & _
                           " [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor]," & _
                           " [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor]" & _
                           " FROM [PosProductMenu]"

         Try
            Dim strSQL As String
            Dim aryWhere As New List(Of String)

            strSQL = strSelect
            For Each spParam As SqlParameter In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then _
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

               ' The choice between LIKE and = is made per parameter from the runtime type of its
               ' Value, so one call can mix both kinds of condition.
               If TypeOf spParam.Value Is String Then
                  aryWhere.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] LIKE " & spParam.ParameterName)
               Else
                  aryWhere.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
               End If
            Next
            If aryWhere.Count > 0 Then
               strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
            End If

            ' The sort follows the completed WHERE clause. Nothing or an empty string becomes
            ' "(SELECT NULL)", and any other text is inserted verbatim, as in the other Sort
            ' methods.
            strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
               scCommand.CommandTimeout = 60

               ' The parameters are attached only after the full SQL text, including ORDER BY, has
               ' been built.
               scCommand.Parameters.AddRange(aspParams)
               Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                  Dim dtData As New clsDtPosProductMenu

                  daAdapter.Fill(dtData)
                  Return dtData
               End Using
            End Using
         Catch tEx As Threading.ThreadAbortException
            toTrace.Exception(tEx)
            Throw
         Catch ex As Exception
            ' Errors are logged and wrapped with the GetDataTable prefix like those of the other
            ' table methods, so the method name alone does not identify which table method failed.
            toTrace.Exception(ex)
            Throw New ApplicationException("clsDbPosProductMenu.GetDataTable: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
         End Try
      End Using
   End Function

#End Region


End Class
