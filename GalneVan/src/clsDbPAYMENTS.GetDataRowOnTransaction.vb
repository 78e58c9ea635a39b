' Reads the PAYMENTS table with ADO.NET and returns the result as a single typed row, a typed
' table or a typed data set. Every method runs its SELECT on the connection and transaction the
' caller passes in, so the reads see that transaction's uncommitted work. The parameter-array
' overloads build a WHERE clause by joining one condition per parameter with AND. The parameter's
' name, with the '@' removed, is used as the column name. The Sort overloads check the caller's
' ORDER BY text against a regular expression before appending it. All errors except a thread abort
' are traced and rethrown wrapped in an ApplicationException.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPAYMENTS

#Region " Row Data Functions "

   Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDrPAYMENTS
      Using oTrace As New TraceObject()

         Dim odrData As clsDrPAYMENTS = Nothing

         Try

            Dim strSql As String
            Dim oParam As SqlParameter
            ' Holds one "[column] = @name" condition per parameter, in argument order. The
            ' conditions are joined with AND, so a row must satisfy all of them.
            Dim alstrWhere As New List(Of String)

            strSql = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"

            For Each oParam In aspParams
               ' The '@' prefix is required because the same name is used both as the placeholder
               ' in the SQL and, with the prefix removed, as the column name.
               If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
               ' Trim strips '@' from both ends of the name, so "@fldPaymentID" becomes
               ' "[fldPaymentID] = @fldPaymentID".
               alstrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
            Next

            ' With no parameters no WHERE is added, so the query reads the whole table and the
            ' method returns whichever row comes first.
            If alstrWhere.Count > 0 Then
               strSql &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
            End If

            ' The transaction is passed to the command because SQL Server rejects a command on a
            ' connection that has an open transaction unless the command is enlisted in it.
            Using oCmd As New SqlCommand(strSql, scConnection, stTransaction)

               oCmd.CommandTimeout = 5
               ' The caller's own parameter objects are attached here. Their values and types are
               ' sent as typed parameters, not pasted into the SQL text.
               oCmd.Parameters.AddRange(aspParams)

               Using oDataAdapter As New SqlDataAdapter(oCmd)

                  Using dtData As New clsDtPAYMENTS

                     oDataAdapter.Fill(dtData)

                     ' The query has no ORDER BY, so when several rows match, which row is "first"
                     ' depends on the server's choice. Callers should filter down to one row.
                     If dtData.Rows.Count > 0 Then
                        odrData = dtData.Rows(0)
                     End If

                  End Using

               End Using

            End Using

         Catch ex As System.Threading.ThreadAbortException
            ' A thread abort is traced and rethrown unchanged rather than wrapped, so the runtime
            ' keeps treating it as an abort.
            oTrace.Exception(ex)
            Throw

         Catch ex As Exception
            oTrace.Exception(ex)
            ' This wrapping also covers the '@' check above, so a bad parameter name reaches the
            ' caller as an ApplicationException whose inner exception carries the original
            ' message.
            Throw New ApplicationException("clsDbPAYMENTS.GetDataRow: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

         End Try

         ' Nothing here means no row matched; a failure never returns Nothing, because every
         ' exception path rethrows.
         Return odrData
      End Using
   End Function

#End Region

#Region " Row Data Functions - Like Filter "

   Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDrPAYMENTS
      Using oTrace As New TraceObject()

         Dim odrData As clsDrPAYMENTS = Nothing

         Try

            Dim strSql As String
            Dim oParam As SqlParameter
            Dim alstrWhere As New List(Of String)

            strSql = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"

            For Each oParam In aspParams
               If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
               ' The choice between LIKE and = depends on the runtime type of Value, not on the
               ' parameter's declared SqlDbType. A DBNull or numeric value therefore uses =.
               If TypeOf oParam.Value Is String Then
                  alstrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oParam.ParameterName)
               Else
                  ' Non-string values, such as IDs or flags, keep the exact-match comparison.
                  alstrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
               End If
            Next

            If alstrWhere.Count > 0 Then
               strSql &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
            End If

            Using oCmd As New SqlCommand(strSql, scConnection, stTransaction)

               oCmd.CommandTimeout = 5
               oCmd.Parameters.AddRange(aspParams)

               Using oDataAdapter As New SqlDataAdapter(oCmd)

                  Using dtData As New clsDtPAYMENTS

                     oDataAdapter.Fill(dtData)

                     If dtData.Rows.Count > 0 Then
                        ' As in GetDataRow, only the first row of an unordered result is returned.
                        odrData = dtData.Rows(0)
                     End If

                  End Using

               End Using

            End Using

         Catch ex As System.Threading.ThreadAbortException
            oTrace.Exception(ex)
            Throw

         Catch ex As Exception
            oTrace.Exception(ex)
            Throw New ApplicationException("clsDbPAYMENTS.GetDataRow: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

         End Try

         Return odrData
      End Using
   End Function

#End Region

#Region " Row Data Functions - By Payment ID "

   ''' <summary>
   ''' Looks up a single payment by its ID and returns Nothing when the ID does not exist. The ID is
   ''' expected to identify one row, so the first row is taken without sorting.
   ''' </summary>
   Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldPaymentID As Long) As clsDrPAYMENTS
      Using oTrace As New TraceObject()

         Dim odrData As clsDrPAYMENTS = Nothing

         Try

            Dim strSql As String

            strSql = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS] WHERE [fldPaymentID] = @fldPaymentID"

            Using oCmd As New SqlCommand(strSql, scConnection, stTransaction)

               oCmd.CommandTimeout = 5
               ' AddWithValue infers the SQL type from the .NET value, so a Long is sent as
               ' bigint.
               oCmd.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

               Using oDataAdapter As New SqlDataAdapter(oCmd)

                  Using dtData As New clsDtPAYMENTS

                     oDataAdapter.Fill(dtData)

                     If dtData.Rows.Count > 0 Then
                        odrData = dtData.Rows(0)
                     End If

                  End Using

               End Using

            End Using

         Catch ex As System.Threading.ThreadAbortException
            oTrace.Exception(ex)
            Throw

         Catch ex As Exception
            oTrace.Exception(ex)
            Throw New ApplicationException("clsDbPAYMENTS.GetDataRow: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

         End Try

         Return odrData
      End Using

   End Function

#End Region

#Region " Data Table Functions "

   ''' <summary>
   ''' Returns every PAYMENTS row in an unspecified order. An empty table gives an empty
   ''' clsDtPAYMENTS, not Nothing.
   ''' </summary>
   Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtPAYMENTS
      Using oTrace As New TraceObject()

         Dim dtData As clsDtPAYMENTS

         Try

            Dim strSql As String

            strSql = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"

            Using oCmd As New SqlCommand(strSql, scConnection, stTransaction)

               oCmd.CommandTimeout = 5

               Using oDataAdapter As New SqlDataAdapter(oCmd)

                  ' The table is created only after the command and adapter are built. If anything
                  ' fails before Fill completes, the exception leaves the method and no partly
                  ' filled table is returned.
                  dtData = New clsDtPAYMENTS
                  oDataAdapter.Fill(dtData)

               End Using

            End Using

         Catch ex As System.Threading.ThreadAbortException
            oTrace.Exception(ex)
            Throw

         Catch ex As Exception
            oTrace.Exception(ex)
            Throw New ApplicationException("clsDbPAYMENTS.GetDataTable: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

         End Try

         ' On the normal path dtData is always assigned, because every failure above rethrows.
         Return dtData
      End Using
   End Function

   ''' <summary>
   ''' Returns every row ordered by strOrderBy. The text is checked before it is concatenated into
   ''' the SQL, because ORDER BY cannot take a SQL parameter.
   ''' </summary>
   Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtPAYMENTS
      Using oTrace As New TraceObject()

         Dim dtData As clsDtPAYMENTS

         Try

            Dim strSql As String

            ' Nothing is tested first, since Regex.IsMatch would throw on a null input. The
            ' pattern accepts one or more comma-separated terms made only of letters, digits, '_',
            ' '.', '[' and ']', each optionally followed by ASC or DESC in any case.
            ' "fldPaymentDescription desc, [fldPaymentID]" passes. An empty string,
            ' "fldPaymentID;" or "a b" fails. Terms that are not real columns still pass and fail
            ' at the server instead.
            If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then Throw New ArgumentException("Invalid sort expression: " & strOrderBy, "strOrderBy")

            ' ORDER BY is placed directly after FROM because this overload has no WHERE clause.
            strSql = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS] ORDER BY " & strOrderBy

            Using oCmd As New SqlCommand(strSql, scConnection, stTransaction)

               oCmd.CommandTimeout = 5

               Using oDataAdapter As New SqlDataAdapter(oCmd)

                  dtData = New clsDtPAYMENTS
                  oDataAdapter.Fill(dtData)

               End Using

            End Using

         Catch ex As System.Threading.ThreadAbortException
            oTrace.Exception(ex)
            Throw

         Catch ex As Exception
            oTrace.Exception(ex)
            Throw New ApplicationException("clsDbPAYMENTS.GetDataTable: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

         End Try

         Return dtData
      End Using
   End Function

   ''' <summary>
   ''' Returns all rows matching every parameter, in an unspecified order, with the same naming
   ''' rules as GetDataRow. With no parameters it behaves like the unfiltered GetDataTable.
   ''' </summary>
   Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDtPAYMENTS
      Using oTrace As New TraceObject()

         Dim dtData As clsDtPAYMENTS

         Try

            Dim strSql As String
            Dim oParam As SqlParameter
            Dim alstrWhere As New List(Of String)

            strSql = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"

            For Each oParam In aspParams
               If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
               alstrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
            Next

            If alstrWhere.Count > 0 Then
               strSql &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
            End If

            Using oCmd As New SqlCommand(strSql, scConnection, stTransaction)

               oCmd.CommandTimeout = 5
               ' The parameter objects added here are the ones whose names were turned into the
               ' WHERE conditions above, so each placeholder has a matching value.
               oCmd.Parameters.AddRange(aspParams)

               Using oDataAdapter As New SqlDataAdapter(oCmd)

                  dtData = New clsDtPAYMENTS
                  oDataAdapter.Fill(dtData)

               End Using

            End Using

         Catch ex As System.Threading.ThreadAbortException
            oTrace.Exception(ex)
            Throw

         Catch ex As Exception
            oTrace.Exception(ex)
            Throw New ApplicationException("clsDbPAYMENTS.GetDataTable: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

         End Try

         Return dtData
      End Using
   End Function

   ''' <summary>
   ''' Combines the equality filter with a validated sort. The WHERE clause is built first because
   ''' SQL requires ORDER BY to follow it.
   ''' </summary>
   Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDtPAYMENTS
      Using oTrace As New TraceObject()

         Dim dtData As clsDtPAYMENTS

         Try

            Dim strSql As String
            Dim oParam As SqlParameter
            Dim alstrWhere As New List(Of String)

            strSql = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"

            For Each oParam In aspParams
               If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
               alstrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
            Next

            If alstrWhere.Count > 0 Then
               strSql &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
            End If

            ' The sort text is validated only after the '@' checks. A bad parameter name is
            ' therefore reported before a bad sort expression, and both surface wrapped in an
            ' ApplicationException.
            If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then Throw New ArgumentException("Invalid sort expression: " & strOrderBy, "strOrderBy")

            ' Appended last, so the final SQL reads SELECT … FROM [PAYMENTS] WHERE … ORDER BY ….
            strSql &= " ORDER BY " & strOrderBy

            Using oCmd As New SqlCommand(strSql, scConnection, stTransaction)

               oCmd.CommandTimeout = 5
               oCmd.Parameters.AddRange(aspParams)

               Using oDataAdapter As New SqlDataAdapter(oCmd)

                  dtData = New clsDtPAYMENTS
                  oDataAdapter.Fill(dtData)

               End Using

            End Using

         Catch ex As System.Threading.ThreadAbortException
            oTrace.Exception(ex)
            Throw

         Catch ex As Exception
            oTrace.Exception(ex)
            Throw New ApplicationException("clsDbPAYMENTS.GetDataTable: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

         End Try

         Return dtData
      End Using
   End Function

#End Region

#Region " Data Table Functions - Like Filter "

   ''' <summary>
   ''' Table form of the LIKE filter. String-valued parameters use LIKE and all others use =, joined
   ''' with AND, and every matching row is returned.
   ''' </summary>
   Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDtPAYMENTS
      Using oTrace As New TraceObject()

         Dim dtData As clsDtPAYMENTS

         Try

            Dim strSql As String
            Dim oParam As SqlParameter
            Dim alstrWhere As New List(Of String)

            strSql = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"

            For Each oParam In aspParams
               If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
               ' For example, "@fldPaymentDescription" with value "%Cash%" and "@fldPaymentActive"
               ' with value True give "[fldPaymentDescription] LIKE @fldPaymentDescription AND
               ' [fldPaymentActive] = @fldPaymentActive".
               If TypeOf oParam.Value Is String Then
                  alstrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oParam.ParameterName)
               Else
                  alstrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
               End If
            Next

            If alstrWhere.Count > 0 Then
               strSql &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
            End If

            Using oCmd As New SqlCommand(strSql, scConnection, stTransaction)

               oCmd.CommandTimeout = 5
               oCmd.Parameters.AddRange(aspParams)

               Using oDataAdapter As New SqlDataAdapter(oCmd)

                  dtData = New clsDtPAYMENTS
                  oDataAdapter.Fill(dtData)

               End Using

            End Using

         Catch ex As System.Threading.ThreadAbortException
            oTrace.Exception(ex)
            Throw

         Catch ex As Exception
            oTrace.Exception(ex)
            Throw New ApplicationException("clsDbPAYMENTS.GetDataTable: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

         End Try

         Return dtData
      End Using
   End Function

   ''' <summary>
   ''' LIKE filter plus a validated ORDER BY. The sort text passes through the same pattern as the
   ''' other Sort overloads.
   ''' </summary>
   Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDtPAYMENTS
      Using oTrace As New TraceObject()

         Dim dtData As clsDtPAYMENTS

         Try

            Dim strSql As String
            Dim oParam As SqlParameter
            Dim alstrWhere As New List(Of String)

            strSql = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"

            For Each oParam In aspParams
               If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
               If TypeOf oParam.Value Is String Then
                  alstrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oParam.ParameterName)
               Else
                  alstrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
               End If
            Next

            If alstrWhere.Count > 0 Then
               strSql &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
            End If

            ' The sort text is checked after the WHERE conditions are built, so a bad parameter
            ' name is reported first.
            If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then Throw New ArgumentException("Invalid sort expression: " & strOrderBy, "strOrderBy")

            strSql &= " ORDER BY " & strOrderBy

            Using oCmd As New SqlCommand(strSql, scConnection, stTransaction)

               oCmd.CommandTimeout = 5
               oCmd.Parameters.AddRange(aspParams)

               Using oDataAdapter As New SqlDataAdapter(oCmd)

                  dtData = New clsDtPAYMENTS
                  oDataAdapter.Fill(dtData)

               End Using

            End Using

         Catch ex As System.Threading.ThreadAbortException
            oTrace.Exception(ex)
            Throw

         Catch ex As Exception
            oTrace.Exception(ex)
            Throw New ApplicationException("clsDbPAYMENTS.GetDataTable: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

         End Try

         Return dtData
      End Using
   End Function
#End Region

#Region " Data Table Functions - By Payment ID "

   ''' <summary>
   ''' Returns a table holding the rows with the given ID: one row when it exists, otherwise an
   ''' empty table rather than Nothing.
   ''' </summary>
   Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldPaymentID As Long) As clsDtPAYMENTS
      Using oTrace As New TraceObject()

         Dim dtData As clsDtPAYMENTS

         Try

            Dim strSql As String

            strSql = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS] WHERE [fldPaymentID] = @fldPaymentID"

            Using oCmd As New SqlCommand(strSql, scConnection, stTransaction)

               oCmd.CommandTimeout = 5
               ' As in the single-row lookup, the Long ID is sent as a bigint parameter.
               oCmd.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

               Using oDataAdapter As New SqlDataAdapter(oCmd)

                  dtData = New clsDtPAYMENTS
                  oDataAdapter.Fill(dtData)

               End Using

            End Using

         Catch ex As System.Threading.ThreadAbortException
            oTrace.Exception(ex)
            Throw

         Catch ex As Exception
            oTrace.Exception(ex)
            Throw New ApplicationException("clsDbPAYMENTS.GetDataTable: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

         End Try

         Return dtData

      End Using
   End Function

   ''' <summary>
   ''' ID lookup with a sort. The WHERE clause is fixed to the ID, so ORDER BY only matters if more
   ''' than one row shares that ID.
   ''' </summary>
   Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldPaymentID As Long) As clsDtPAYMENTS
      Using oTrace As New TraceObject()

         Dim dtData As clsDtPAYMENTS

         Try

            Dim strSql As String

            ' Same sort-text check as the other Sort overloads. Here it runs before any SQL is
            ' built.
            If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then Throw New ArgumentException("Invalid sort expression: " & strOrderBy, "strOrderBy")

            strSql = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS] WHERE [fldPaymentID] = @fldPaymentID ORDER BY " & strOrderBy

            Using oCmd As New SqlCommand(strSql, scConnection, stTransaction)

               oCmd.CommandTimeout = 5
               oCmd.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

               Using oDataAdapter As New SqlDataAdapter(oCmd)

                  dtData = New clsDtPAYMENTS
                  oDataAdapter.Fill(dtData)

               End Using

            End Using

         Catch ex As System.Threading.ThreadAbortException
            oTrace.Exception(ex)
            Throw

         Catch ex As Exception
            oTrace.Exception(ex)
            Throw New ApplicationException("clsDbPAYMENTS.GetDataTable: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

         End Try

         Return dtData

      End Using
   End Function

#End Region

#Region " Data Set Functions "

   ''' <summary>
   ''' Loads all rows into a clsDsPAYMENTS instead of a standalone table.
   ''' </summary>
   Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPAYMENTS
      Using oTrace As New TraceObject()

         Dim dsData As clsDsPAYMENTS

         Try

            Dim strSql As String

            strSql = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"

            Using oCmd As New SqlCommand(strSql, scConnection, stTransaction)

               oCmd.CommandTimeout = 5

               Using oDataAdapter As New SqlDataAdapter(oCmd)

                  dsData = New clsDsPAYMENTS
                  ' The table name argument makes Fill load into the data set's table called
                  ' "PAYMENTS", creating that table if the data set does not already contain it.
                  oDataAdapter.Fill(dsData, "PAYMENTS")

               End Using

            End Using

         Catch ex As System.Threading.ThreadAbortException
            oTrace.Exception(ex)
            Throw

         Catch ex As Exception
            oTrace.Exception(ex)
            Throw New ApplicationException("clsDbPAYMENTS.GetDataSet: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

         End Try

         Return dsData
      End Using
   End Function

   ''' <summary>
   ''' Data-set form of the sorted full read. The ORDER BY text is validated exactly as in
   ''' GetDataTableSort.
   ''' </summary>
   Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPAYMENTS
      Using oTrace As New TraceObject()

         Dim dsData As clsDsPAYMENTS

         Try

            Dim strSql As String

            ' An invalid or Nothing sort text throws before any command is created, and the Catch
            ' below wraps it.
            If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then Throw New ArgumentException("Invalid sort expression: " & strOrderBy, "strOrderBy")

            strSql = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS] ORDER BY " & strOrderBy

            Using oCmd As New SqlCommand(strSql, scConnection, stTransaction)

               oCmd.CommandTimeout = 5

               Using oDataAdapter As New SqlDataAdapter(oCmd)

                  dsData = New clsDsPAYMENTS
                  oDataAdapter.Fill(dsData, "PAYMENTS")

               End Using

            End Using

         Catch ex As System.Threading.ThreadAbortException
            oTrace.Exception(ex)
            Throw

         Catch ex As Exception
            oTrace.Exception(ex)
            Throw New ApplicationException("clsDbPAYMENTS.GetDataSet: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

         End Try

         Return dsData
      End Using
   End Function

   Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDsPAYMENTS
      Using oTrace As New TraceObject()

         Dim dsData As clsDsPAYMENTS

         Try

            Dim strSql As String
            Dim oParam As SqlParameter
            Dim alstrWhere As New List(Of String)

            strSql = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"

            For Each oParam In aspParams
               If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
               alstrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
            Next

            If alstrWhere.Count > 0 Then
               strSql &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
            End If

            Using oCmd As New SqlCommand(strSql, scConnection, stTransaction)

               oCmd.CommandTimeout = 5
               oCmd.Parameters.AddRange(aspParams)

               Using oDataAdapter As New SqlDataAdapter(oCmd)

                  dsData = New clsDsPAYMENTS
                  ' Rows land in the "PAYMENTS" table of the data set, as in the unfiltered
                  ' GetDataSet.
                  oDataAdapter.Fill(dsData, "PAYMENTS")

               End Using

            End Using

         Catch ex As System.Threading.ThreadAbortException
            oTrace.Exception(ex)
            Throw

         Catch ex As Exception
            oTrace.Exception(ex)
            Throw New ApplicationException("clsDbPAYMENTS.GetDataSet: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)

         End Try

         ' The data set is returned even when no rows matched; in that case its PAYMENTS table is
         ' simply empty.
         Return dsData
      End Using
   End Function

#End Region

End Class
