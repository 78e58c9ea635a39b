' Reads rows of the OPERATOR table over a caller-supplied SqlConnection and returns them as one
' row, a filled table or a filled dataset. Every query selects the same ten columns. Filters come
' either from a fixed Int16 operator code or from SqlParameter objects whose names double as
' column names, joined with AND into a WHERE clause. Sort variants append ORDER BY text only after
' CheckOrderBy accepts it. Each method reports failures to a TraceObject before rethrowing them,
' and the caller keeps ownership of the connection, which is never disposed here.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Partial Public NotInheritable Class clsDbOPERATOR

   ''' <summary>
   ''' Gatekeeper for the ORDER BY text, which is concatenated into the SQL rather than passed as a
   ''' parameter. It returns its input unchanged when it passes and throws otherwise, so callers can
   ''' inline it while building the statement.
   ''' </summary>
   Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
      ' The pattern accepts a comma-separated list of items, each made of word characters,
      ' brackets and dots, with an optional ASC or DESC in any letter case and optional
      ' surrounding whitespace. For example, "fldOperatorName desc, [fldOperatorCode]" passes,
      ' while "fldOperatorName; x" fails on the semicolon and an empty string fails because each
      ' item needs at least one character.
      If strOrderBy Is Nothing OrElse Not Regex.IsMatch( _
         strOrderBy, _
         "^\s*[\w\[\]\.]+(\s+(ASC|DESC))?(\s*,\s*[\w\[\]\.]+(\s+(ASC|DESC))?)*\s*$", _
         RegexOptions.IgnoreCase _
      ) Then
         ' Nothing and non-matching text both end here, and the message repeats the rejected text.
         ' Because every caller invokes this inside its Try block, this ArgumentException reaches
         ' the caller wrapped in an ApplicationException.
         Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
      End If
      Return strOrderBy
   End Function

   ''' <summary>
   ''' Returns the first row whose columns equal the given parameter values, or Nothing when no row
   ''' matches. With no parameters every row qualifies and the first one filled is returned, which
   ''' has no defined order because the query has no ORDER BY.
   ''' </summary>
   Friend Shared Function GetDataRow( _
      ByVal scConnection As SqlConnection, _
      ByVal ParamArray aspParams As SqlParameter() _
   ) As clsDrOPERATOR
      ' The TraceObject spans the whole call, so its disposal runs on both the return and the
      ' throw paths after any exception has been recorded.
      Using tobject As New modPerformance.TraceObject
         Dim objReturn As clsDrOPERATOR = Nothing
         Try
            Dim strSql As String
            Dim aspParam As SqlParameter
            Dim alstrWhere As New List(Of String)
            
            strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"

            ' consider each parameter
            For Each aspParam In aspParams
               ' Each parameter name is also used as the column name, so the leading '@' is
               ' required both to mark the SQL parameter and to be stripped off below. A name
               ' without it aborts the query before anything is sent.
               If aspParam.ParameterName.StartsWith("@") = False Then
                  Throw New ApplicationException( _
                     "Parameter name missing leading '@'. " & _
                     "Parameter: " & aspParam.ParameterName _
                  )
               End If
               ' Trim removes '@' from both ends of the name, so "@fldOperatorName" yields
               ' "[fldOperatorName] = @fldOperatorName". The name must therefore match a real
               ' OPERATOR column, or the server rejects the statement.
               alstrWhere.Add( _
                  "[" & aspParam.ParameterName.Trim( _
                    New Char() {CChar("@")} _
                  ) & "] = " & aspParam.ParameterName _
               )
            Next aspParam

            ' With no parameters the WHERE clause is omitted, rather than left empty, so the
            ' statement stays valid. Two parameters produce "WHERE [a] = @a AND [b] = @b".
            If alstrWhere.Count > 0 Then
               strSql &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
            End If

            Using scmdCmd As New SqlCommand(strSql, scConnection)
               ' CommandTimeout is in seconds, so a query that runs longer than five seconds fails
               ' with a timeout. That failure is wrapped like any other error below.
               scmdCmd.CommandTimeout = 5
               ' The caller's own SqlParameter objects are attached to this command. A parameter
               ' still held by another command's collection makes AddRange throw, so callers
               ' should pass fresh parameter objects.
               scmdCmd.Parameters.AddRange(aspParams)
               Using sdaAdapter As New SqlDataAdapter(scmdCmd)
                  Using dtlTable As New clsDtOPERATOR
                     ' If the connection is closed, Fill opens it and closes it again afterwards;
                     ' an already open connection is left open.
                     sdaAdapter.Fill(dtlTable)
                     If dtlTable.Rows.Count > 0 Then
                        ' Only the first filled row is kept and returned as the row type, and any
                        ' further matches are ignored.
                        objReturn = dtlTable.Rows(0)
                     End If
                  End Using
               End Using
            End Using

         Catch ex_thread As Threading.ThreadAbortException
            ' A thread abort is recorded and then rethrown as is, so callers see the abort itself
            ' rather than an ApplicationException wrapper.
            tobject.Exception(ex_thread)
            Throw
         Catch ex As Exception
            tobject.Exception(ex)
            ' Every other failure, including the missing-'@' check above and SQL or timeout
            ' errors, is logged and then wrapped, with the original kept as the inner exception.
            Throw New ApplicationException( _
               "clsDbOPERATOR.GetDataRow: Error retrieving data from table ""OPERATOR"": " & _
               ex.Message, ex _
            )
         End Try
         ' Stays Nothing when the query matched no rows.
         Return objReturn
      End Using
   End Function

   ''' <summary>
   ''' Same as GetDataRow, except that text-valued parameters are matched with LIKE, so a value such
   ''' as "Sm%" selects names that start with "Sm". The first matching row is returned, or Nothing
   ''' when none match.
   ''' </summary>
   Friend Shared Function GetDataRowLike( _
      ByVal scConnection As SqlConnection, _
      ByVal ParamArray aspParams As SqlParameter() _
   ) As clsDrOPERATOR
      Using tobject As New modPerformance.TraceObject
         Dim objReturn As clsDrOPERATOR = Nothing
         Try
            Dim strSql As String
            Dim aspParam As SqlParameter
            Dim alstrWhere As New List(Of String)
            
            strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"

            ' consider each parameter
            For Each aspParam In aspParams
               If aspParam.ParameterName.StartsWith("@") = False Then
                  Throw New ApplicationException( _
                     "Parameter name missing leading '@'. " & _
                     "Parameter: " & aspParam.ParameterName _
                  )
               End If
               ' The operator is chosen by the runtime type of the value and not by the
               ' parameter's declared SqlDbType. A string value makes the % and _ characters act
               ' as wildcards.
               If TypeOf aspParam.Value Is String Then
                  alstrWhere.Add( _
                     "[" & aspParam.ParameterName.Trim( _
                       New Char() {CChar("@")} _
                     ) & "] LIKE " & aspParam.ParameterName _
                  )
               Else
                  ' Non-string values, including numbers, booleans and DBNull, fall back to plain
                  ' equality.
                  alstrWhere.Add( _
                     "[" & aspParam.ParameterName.Trim( _
                       New Char() {CChar("@")} _
                     ) & "] = " & aspParam.ParameterName _
                  )
               End If
            Next aspParam

            If alstrWhere.Count > 0 Then
               strSql &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
            End If

            Using scmdCmd As New SqlCommand(strSql, scConnection)
               scmdCmd.CommandTimeout = 5
               scmdCmd.Parameters.AddRange(aspParams)
               Using sdaAdapter As New SqlDataAdapter(scmdCmd)
                  Using dtlTable As New clsDtOPERATOR
                     sdaAdapter.Fill(dtlTable)
                     If dtlTable.Rows.Count > 0 Then
                        objReturn = dtlTable.Rows(0)
                     End If
                  End Using
               End Using
            End Using

         Catch ex_thread As Threading.ThreadAbortException
            tobject.Exception(ex_thread)
            Throw
         Catch ex As Exception
            tobject.Exception(ex)
            ' This wrapper message names GetDataRow, the same text the equality version uses.
            Throw New ApplicationException( _
               "clsDbOPERATOR.GetDataRow: Error retrieving data from table ""OPERATOR"": " & _
               ex.Message, ex _
            )
         End Try
         Return objReturn
      End Using
   End Function

   ''' <summary>
   ''' Fetches a single operator by its code. The code is a key-style filter with a fixed WHERE
   ''' clause, so no parameter-name handling is needed, and Nothing is returned when the code does
   ''' not exist.
   ''' </summary>
   Friend Shared Function GetDataRow( _
      ByVal scConnection As SqlConnection, _
      ByVal shtfldOperatorCode As Int16 _
   ) As clsDrOPERATOR
      Using tobject As New modPerformance.TraceObject
         Dim objReturn As clsDrOPERATOR = Nothing
         Try
            Dim strSql As String
            strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR] WHERE [fldOperatorCode] = @fldOperatorCode"

            Using scmdCmd As New SqlCommand(strSql, scConnection)
               scmdCmd.CommandTimeout = 5
               ' AddWithValue infers the parameter type from the Int16 argument, so the value is
               ' sent as a smallint.
               scmdCmd.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
               Using sdaAdapter As New SqlDataAdapter(scmdCmd)
                  Using dtlTable As New clsDtOPERATOR
                     sdaAdapter.Fill(dtlTable)
                     If dtlTable.Rows.Count > 0 Then
                        objReturn = dtlTable.Rows(0)
                     End If
                  End Using
               End Using
            End Using

         Catch ex_thread As Threading.ThreadAbortException
            tobject.Exception(ex_thread)
            Throw
         Catch ex As Exception
            tobject.Exception(ex)
            Throw New ApplicationException( _
               "clsDbOPERATOR.GetDataRow: Error retrieving data from table ""OPERATOR"": " & _
               ex.Message, ex _
            )
         End Try
         Return objReturn
      End Using
   End Function

   ''' <summary>
   ''' Returns the whole OPERATOR table in the typed table class, with rows in whatever order the
   ''' server produces.
   ''' </summary>
   Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtOPERATOR
      Using tobject As New modPerformance.TraceObject
         Try
            Dim strSql As String
            strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"

            Using scmdCmd As New SqlCommand(strSql, scConnection)
               scmdCmd.CommandTimeout = 5
               Using sdaAdapter As New SqlDataAdapter(scmdCmd)
                  ' This table is not in a Using block because ownership passes to the caller, who
                  ' receives it filled.
                  Dim dtlTable As New clsDtOPERATOR
                  sdaAdapter.Fill(dtlTable)
                  Return dtlTable
               End Using
            End Using

         Catch ex_thread As Threading.ThreadAbortException
            tobject.Exception(ex_thread)
            Throw
         Catch ex As Exception
            tobject.Exception(ex)
            Throw New ApplicationException( _
               "clsDbOPERATOR.GetDataTable: Error retrieving data from table ""OPERATOR"": " & _
               ex.Message, ex _
            )
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Same as the unfiltered GetDataTable, but the rows are sorted by caller-supplied ORDER BY
   ''' text. That text is checked by CheckOrderBy, so only column-list syntax is accepted.
   ''' </summary>
   Friend Shared Function GetDataTableSort( _
      ByVal strOrderBy As String, _
      ByVal scConnection As SqlConnection _
   ) As clsDtOPERATOR
      Using tobject As New modPerformance.TraceObject
         Try
            Dim strSql As String
            ' CheckOrderBy runs while the SQL string is built, so invalid sort text throws before
            ' any command is created or any connection activity happens.
            strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR] ORDER BY " & CheckOrderBy(strOrderBy)

            Using scmdCmd As New SqlCommand(strSql, scConnection)
               scmdCmd.CommandTimeout = 5
               Using sdaAdapter As New SqlDataAdapter(scmdCmd)
                  Dim dtlTable As New clsDtOPERATOR
                  sdaAdapter.Fill(dtlTable)
                  Return dtlTable
               End Using
            End Using

         Catch ex_thread As Threading.ThreadAbortException
            tobject.Exception(ex_thread)
            Throw
         Catch ex As Exception
            tobject.Exception(ex)
            Throw New ApplicationException( _
               "clsDbOPERATOR.GetDataTable: Error retrieving data from table ""OPERATOR"": " & _
               ex.Message, ex _
            )
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Returns all rows whose columns equal the given parameter values, combined with AND. With no
   ''' parameters the whole table is returned.
   ''' </summary>
   Friend Shared Function GetDataTable( _
      ByVal scConnection As SqlConnection, _
      ByVal ParamArray aspParams As SqlParameter() _
   ) As clsDtOPERATOR
      Using tobject As New modPerformance.TraceObject
         Try
            Dim strSql As String
            Dim aspParam As SqlParameter
            Dim alstrWhere As New List(Of String)
            
            strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"

            ' consider each parameter
            For Each aspParam In aspParams
               If aspParam.ParameterName.StartsWith("@") = False Then
                  Throw New ApplicationException( _
                     "Parameter name missing leading '@'. " & _
                     "Parameter: " & aspParam.ParameterName _
                  )
               End If
               alstrWhere.Add( _
                  "[" & aspParam.ParameterName.Trim( _
                    New Char() {CChar("@")} _
                  ) & "] = " & aspParam.ParameterName _
               )
            Next aspParam

            ' Joining with " AND " means every parameter must match. No OR combinations can be
            ' expressed through this overload.
            If alstrWhere.Count > 0 Then
               strSql &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
            End If

            Using scmdCmd As New SqlCommand(strSql, scConnection)
               scmdCmd.CommandTimeout = 5
               scmdCmd.Parameters.AddRange(aspParams)
               Using sdaAdapter As New SqlDataAdapter(scmdCmd)
                  Dim dtlTable As New clsDtOPERATOR
                  sdaAdapter.Fill(dtlTable)
                  ' An empty result still returns a table with no rows, never Nothing.
                  Return dtlTable
               End Using
            End Using

         Catch ex_thread As Threading.ThreadAbortException
            tobject.Exception(ex_thread)
            Throw
         Catch ex As Exception
            tobject.Exception(ex)
            Throw New ApplicationException( _
               "clsDbOPERATOR.GetDataTable: Error retrieving data from table ""OPERATOR"": " & _
               ex.Message, ex _
            )
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Combines the equality filter with a checked sort. The WHERE clause is built first and ORDER
   ''' BY is appended after it, the only order SQL accepts.
   ''' </summary>
   Friend Shared Function GetDataTableSort( _
      ByVal strOrderBy As String, _
      ByVal scConnection As SqlConnection, _
      ByVal ParamArray aspParams As SqlParameter() _
   ) As clsDtOPERATOR
      Using tobject As New modPerformance.TraceObject
         Try
            Dim strSql As String
            Dim aspParam As SqlParameter
            Dim alstrWhere As New List(Of String)
            
            strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"

            ' consider each parameter
            For Each aspParam In aspParams
               If aspParam.ParameterName.StartsWith("@") = False Then
                  Throw New ApplicationException( _
                     "Parameter name missing leading '@'. " & _
                     "Parameter: " & aspParam.ParameterName _
                  )
               End If
               alstrWhere.Add( _
                  "[" & aspParam.ParameterName.Trim( _
                    New Char() {CChar("@")} _
                  ) & "] = " & aspParam.ParameterName _
               )
            Next aspParam

            If alstrWhere.Count > 0 Then
               strSql &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
            End If

            ' Sort text is validated here, after the parameter loop, so a parameter name missing
            ' its '@' is reported before a bad sort string.
            strSql &= " ORDER BY " & CheckOrderBy(strOrderBy)
            Using scmdCmd As New SqlCommand(strSql, scConnection)
               scmdCmd.CommandTimeout = 5
               scmdCmd.Parameters.AddRange(aspParams)
               Using sdaAdapter As New SqlDataAdapter(scmdCmd)
                  Dim dtlTable As New clsDtOPERATOR
                  sdaAdapter.Fill(dtlTable)
                  Return dtlTable
               End Using
            End Using

         Catch ex_thread As Threading.ThreadAbortException
            tobject.Exception(ex_thread)
            Throw
         Catch ex As Exception
            tobject.Exception(ex)
            Throw New ApplicationException( _
               "clsDbOPERATOR.GetDataTable: Error retrieving data from table ""OPERATOR"": " & _
               ex.Message, ex _
            )
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Table-returning twin of GetDataRowLike. String values become LIKE patterns, other values use
   ''' equality, and every matching row is returned instead of only the first.
   ''' </summary>
   Friend Shared Function GetDataTableLike( _
      ByVal scConnection As SqlConnection, _
      ByVal ParamArray aspParams As SqlParameter() _
   ) As clsDtOPERATOR
      Using tobject As New modPerformance.TraceObject
         Try
            Dim strSql As String
            Dim aspParam As SqlParameter
            Dim alstrWhere As New List(Of String)
            
            strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"

            ' consider each parameter
            For Each aspParam In aspParams
               If aspParam.ParameterName.StartsWith("@") = False Then
                  Throw New ApplicationException( _
                     "Parameter name missing leading '@'. " & _
                     "Parameter: " & aspParam.ParameterName _
                  )
               End If
               ' A value of "%" matches every non-null entry in that column, while an exact string
               ' without wildcards behaves much like equality.
               If TypeOf aspParam.Value Is String Then
                  alstrWhere.Add( _
                     "[" & aspParam.ParameterName.Trim( _
                       New Char() {CChar("@")} _
                     ) & "] LIKE " & aspParam.ParameterName _
                  )
               Else
                  alstrWhere.Add( _
                     "[" & aspParam.ParameterName.Trim( _
                       New Char() {CChar("@")} _
                     ) & "] = " & aspParam.ParameterName _
                  )
               End If
            Next aspParam

            If alstrWhere.Count > 0 Then
               strSql &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
            End If

            Using scmdCmd As New SqlCommand(strSql, scConnection)
               scmdCmd.CommandTimeout = 5
               scmdCmd.Parameters.AddRange(aspParams)
               Using sdaAdapter As New SqlDataAdapter(scmdCmd)
                  Dim dtlTable As New clsDtOPERATOR
                  sdaAdapter.Fill(dtlTable)
                  Return dtlTable
               End Using
            End Using

         Catch ex_thread As Threading.ThreadAbortException
            tobject.Exception(ex_thread)
            Throw
         Catch ex As Exception
            tobject.Exception(ex)
            Throw New ApplicationException( _
               "clsDbOPERATOR.GetDataTable: Error retrieving data from table ""OPERATOR"": " & _
               ex.Message, ex _
            )
         End Try
      End Using
   End Function

   ''' <summary>
   ''' LIKE filtering plus a checked ORDER BY. The clause order in the finished statement is SELECT,
   ''' then WHERE, then ORDER BY.
   ''' </summary>
   Friend Shared Function GetDataTableLikeSort( _
      ByVal strOrderBy As String, _
      ByVal scConnection As SqlConnection, _
      ByVal ParamArray aspParams As SqlParameter() _
   ) As clsDtOPERATOR
      Using tobject As New modPerformance.TraceObject
         Try
            Dim strSql As String
            Dim aspParam As SqlParameter
            Dim alstrWhere As New List(Of String)
            
            strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"

            ' consider each parameter
            For Each aspParam In aspParams
               If aspParam.ParameterName.StartsWith("@") = False Then
                  Throw New ApplicationException( _
                     "Parameter name missing leading '@'. " & _
                     "Parameter: " & aspParam.ParameterName _
                  )
               End If
               If TypeOf aspParam.Value Is String Then
                  alstrWhere.Add( _
                     "[" & aspParam.ParameterName.Trim( _
                       New Char() {CChar("@")} _
                     ) & "] LIKE " & aspParam.ParameterName _
                  )
               Else
                  alstrWhere.Add( _
                     "[" & aspParam.ParameterName.Trim( _
                       New Char() {CChar("@")} _
                     ) & "] = " & aspParam.ParameterName _
                  )
               End If
            Next aspParam

            If alstrWhere.Count > 0 Then
               strSql &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
            End If

            ' Appending happens after the WHERE clause has been attached, so filters and sort stay
            ' in valid SQL order whether or not any parameters were given.
            strSql &= " ORDER BY " & CheckOrderBy(strOrderBy)
            Using scmdCmd As New SqlCommand(strSql, scConnection)
               scmdCmd.CommandTimeout = 5
               scmdCmd.Parameters.AddRange(aspParams)
               Using sdaAdapter As New SqlDataAdapter(scmdCmd)
                  Dim dtlTable As New clsDtOPERATOR
                  sdaAdapter.Fill(dtlTable)
                  Return dtlTable
               End Using
            End Using

         Catch ex_thread As Threading.ThreadAbortException
            tobject.Exception(ex_thread)
            Throw
         Catch ex As Exception
            tobject.Exception(ex)
            Throw New ApplicationException( _
               "clsDbOPERATOR.GetDataTable: Error retrieving data from table ""OPERATOR"": " & _
               ex.Message, ex _
            )
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Returns the rows for one operator code as a table rather than a single row. The table is
   ''' empty when the code does not exist.
   ''' </summary>
   Friend Shared Function GetDataTable( _
      ByVal scConnection As SqlConnection, _
      ByVal shtfldOperatorCode As Int16 _
   ) As clsDtOPERATOR
      Using tobject As New modPerformance.TraceObject
         Try
            Dim strSql As String
            strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR] WHERE [fldOperatorCode] = @fldOperatorCode"

            Using scmdCmd As New SqlCommand(strSql, scConnection)
               scmdCmd.CommandTimeout = 5
               ' As in the single-row version, the Int16 argument makes the parameter a smallint,
               ' and the name must match the placeholder in the fixed SQL.
               scmdCmd.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
               Using sdaAdapter As New SqlDataAdapter(scmdCmd)
                  Dim dtlTable As New clsDtOPERATOR
                  sdaAdapter.Fill(dtlTable)
                  Return dtlTable
               End Using
            End Using

         Catch ex_thread As Threading.ThreadAbortException
            tobject.Exception(ex_thread)
            Throw
         Catch ex As Exception
            tobject.Exception(ex)
            Throw New ApplicationException( _
               "clsDbOPERATOR.GetDataTable: Error retrieving data from table ""OPERATOR"": " & _
               ex.Message, ex _
            )
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Code-filtered table with a checked sort. Note that the sort text comes first among the
   ''' parameters, ahead of the connection.
   ''' </summary>
   Friend Shared Function GetDataTableSort( _
      ByVal strOrderBy As String, _
      ByVal scConnection As SqlConnection, _
      ByVal shtfldOperatorCode As Int16 _
   ) As clsDtOPERATOR
      Using tobject As New modPerformance.TraceObject
         Try
            Dim strSql As String
            ' The sort text is inserted after the fixed WHERE clause. With a single code filter,
            ' the ordering only matters when several rows share that code.
            strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR] WHERE [fldOperatorCode] = @fldOperatorCode ORDER BY " & CheckOrderBy(strOrderBy)

            Using scmdCmd As New SqlCommand(strSql, scConnection)
               scmdCmd.CommandTimeout = 5
               scmdCmd.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
               Using sdaAdapter As New SqlDataAdapter(scmdCmd)
                  Dim dtlTable As New clsDtOPERATOR
                  sdaAdapter.Fill(dtlTable)
                  Return dtlTable
               End Using
            End Using

         Catch ex_thread As Threading.ThreadAbortException
            tobject.Exception(ex_thread)
            Throw
         Catch ex As Exception
            tobject.Exception(ex)
            Throw New ApplicationException( _
               "clsDbOPERATOR.GetDataTable: Error retrieving data from table ""OPERATOR"": " & _
               ex.Message, ex _
            )
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Returns the whole OPERATOR table inside the typed dataset class instead of a bare table.
   ''' </summary>
   Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsOPERATOR
      Using tobject As New modPerformance.TraceObject
         Try
            Dim strSql As String
            strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"

            Using scmdCmd As New SqlCommand(strSql, scConnection)
               scmdCmd.CommandTimeout = 5
               Using sdaAdapter As New SqlDataAdapter(scmdCmd)
                  Dim dtsTables As New clsDsOPERATOR
                  ' The table name argument makes Fill load the rows into the dataset table named
                  ' OPERATOR, creating it if the dataset has none of that name.
                  sdaAdapter.Fill(dtsTables, "OPERATOR")
                  Return dtsTables
               End Using
            End Using

         Catch ex_thread As Threading.ThreadAbortException
            tobject.Exception(ex_thread)
            Throw
         Catch ex As Exception
            tobject.Exception(ex)
            Throw New ApplicationException( _
               "clsDbOPERATOR.GetDataSet: Error retrieving data from table ""OPERATOR"": " & _
               ex.Message, ex _
            )
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Dataset version of the sorted full-table read. The sort text passes through CheckOrderBy
   ''' before it is inserted.
   ''' </summary>
   Friend Shared Function GetDataSetSort( _
      ByVal strOrderBy As String, _
      ByVal scConnection As SqlConnection _
   ) As clsDsOPERATOR
      Using tobject As New modPerformance.TraceObject
         Try
            Dim strSql As String
            ' A rejected sort string throws here, inside the Try block, so it reaches the caller
            ' as an ApplicationException whose inner exception is the ArgumentException.
            strSql = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR] ORDER BY " & CheckOrderBy(strOrderBy)

            Using scmdCmd As New SqlCommand(strSql, scConnection)
               scmdCmd.CommandTimeout = 5
               Using sdaAdapter As New SqlDataAdapter(scmdCmd)
                  Dim dtsTables As New clsDsOPERATOR
                  sdaAdapter.Fill(dtsTables, "OPERATOR")
                  Return dtsTables
               End Using
            End Using

         Catch ex_thread As Threading.ThreadAbortException
            tobject.Exception(ex_thread)
            Throw
         Catch ex As Exception
            tobject.Exception(ex)
            ' Dataset methods use their own message prefix, so logged failures can be told apart
            ' from the table-returning reads.
            Throw New ApplicationException( _
               "clsDbOPERATOR.GetDataSet: Error retrieving data from table ""OPERATOR"": " & _
               ex.Message, ex _
            )
         End Try
      End Using
   End Function

End Class
