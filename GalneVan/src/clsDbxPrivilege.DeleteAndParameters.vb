Imports System.Data.SqlClient
Imports System.Globalization

Partial Public NotInheritable Class clsDbxPrivilege

		''' <summary>
	    ''' Fills a dataset with data in table xPrivilege in the database
	    ''' </summary>
	    ''' <param name="dsDataSet">Dataset to hold the result</param>
	    ''' <param name="strOrderBy">Order clause.  If more than one, separate wit a comma.</param>
	    ''' <param name="aspParams">Variable number of filter parameters</param>
	    ''' <remarks>Versions 1.0.0 and later</remarks>
	    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())
	        Using Trace As New TraceObject
	            Try
	                Dim strSQL As String
	                Dim p As SqlParameter
	                Dim lstSQLFilter As New List(Of String)

	                strSQL = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"

	                For Each p In aspParams
	                    If Not p.ParameterName.StartsWith("@") Then
	                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
	                    End If
	                    ' The column name is the parameter name with '@' trimmed from both ends,
	                    ' so it must match a column exactly: "@AccessID" gives "[AccessID] =
	                    ' @AccessID". A DBNull value matches no rows, since "= NULL" is never true
	                    ' under the default ANSI_NULLS setting.
	                    lstSQLFilter.Add("[" & p.ParameterName.Trim(New [Char]() {"@"c}) & "] = " & p.ParameterName)
	                Next

				    If lstSQLFilter.Count > 0 Then
				        strSQL &= " WHERE " & Join(lstSQLFilter.ToArray(), " AND ")
				    End If

				    ' strOrderBy is inserted as text, not as a parameter. It must be a
				    ' column list such as "[AccessID], [AccessDescription] DESC", or the statement
				    ' fails to parse.
				    strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				    ' If the connection has a pending local transaction, stTransaction must be
				    ' that transaction or execution throws. Pass Nothing when there is none.
				    Using cmdSQL As New SqlCommand(strSQL, scConnection, stTransaction)
				        ' The timeout is 60 seconds rather than the ADO.NET default of 30. When it
				        ' expires a SqlException is raised, which is wrapped below.
				        cmdSQL.CommandTimeout = 60
				        ' A SqlParameter can belong to only one parameter collection at a time,
				        ' and disposing the command does not release it. The same parameter
				        ' objects therefore cannot be passed to a second call; build new ones with
				        ' the Param functions each time.
				        cmdSQL.Parameters.AddRange(aspParams)

				        Using daAdapter As New SqlDataAdapter(cmdSQL)
		                    ' Fill adds rows to any existing "xPrivilege" table in the dataset. If
		                    ' that table has a primary key, rows with the same key are merged;
		                    ' otherwise they are appended. A closed connection is opened for the
		                    ' fill and closed again afterwards.
		                    daAdapter.Fill(dsDataSet, "xPrivilege")
		                End Using
		            End Using
		        Catch ex As Threading.ThreadAbortException
	                ' ThreadAbortException is logged and rethrown unchanged rather than wrapped;
	                ' the runtime raises it again at the end of the handler anyway.
	                Trace.Exception(ex)
	                Throw
	            Catch ex As Exception
	                Trace.Exception(ex)
					' Any other error is logged and wrapped in ApplicationException, keeping the
					' original as the inner exception.
					Throw New ApplicationException("clsDbxPrivilege.Fill: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
		        End Try
		    End Using
	    End Sub 'Fill

		''' <summary>
	    ''' Fills a dataset with data in table xPrivilege in the database
	    ''' </summary>
	    ''' <param name="dsDataSet">Dataset to hold the result</param>
	    ''' <param name="aspParams">Variable number of filter parameters</param>
	    ''' <remarks>Versions 1.0.0 and later</remarks>
	    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())
	        ' Same query as FillSort without ordering. String filters match by LIKE; all other
	        ' filters match by equality.
	        Using Trace As New TraceObject
	            Try
	                Dim strSQL As String
	                Dim p As SqlParameter
	                Dim lstSQLFilter As New List(Of String)

	                strSQL = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"

	                For Each p In aspParams
	                    If Not p.ParameterName.StartsWith("@") Then
	                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
	                    End If

	                    ' String values are compared with LIKE, so a value built by
	                    ' ParamAccessDescription is also read as a pattern. Values of any other
	                    ' type, DBNull included, use "=".
	                    If TypeOf p.Value Is String Then
	                        lstSQLFilter.Add("[" & p.ParameterName.Trim(New [Char]() {"@"c}) & "] LIKE " & p.ParameterName)
	                    Else
	                        lstSQLFilter.Add("[" & p.ParameterName.Trim(New [Char]() {"@"c}) & "] = " & p.ParameterName)
	                    End If
	                Next

	                If lstSQLFilter.Count > 0 Then
	                    strSQL &= " WHERE " & Join(lstSQLFilter.ToArray(), " AND ")
	                End If

	                ' There is no ORDER BY here, so row order is whatever SQL Server returns and
	                ' may differ between calls.
	                Using cmdSQL As New SqlCommand(strSQL, scConnection, stTransaction)
	                    cmdSQL.CommandTimeout = 60
	                    ' The same rule applies: parameters attached here cannot be added to
	                    ' another command afterwards.
	                    cmdSQL.Parameters.AddRange(aspParams)

	                    Using daAdapter As New SqlDataAdapter(cmdSQL)
	                        daAdapter.Fill(dsDataSet, "xPrivilege")
	                    End Using
	                End Using
	            Catch ex As Threading.ThreadAbortException
	                Trace.Exception(ex)
	                Throw
	            Catch ex As Exception
	                Trace.Exception(ex)

	                Throw New ApplicationException("clsDbxPrivilege.Fill: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
	            End Try
	        End Using
	    End Sub 'Fill

		''' <summary>
	    ''' Fills a dataset with data in table xPrivilege in the database
	    ''' </summary>
	    ''' <param name="dsDataSet">Dataset to hold the result</param>
	    ''' <param name="strOrderBy">Order clause.  If more than one, separate wit a comma.</param>
	    ''' <param name="aspParams">Variable number of filter parameters</param>
	    ''' <remarks>Versions 1.0.0 and later</remarks>
	    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())
	        ' Combines the LIKE matching of FillLike with the ordering of FillSort.
	        Using Trace As New TraceObject
	            Try

	                Dim strSQL As String
	                Dim p As SqlParameter
	                Dim lstSQLFilter As New List(Of String)

	                strSQL = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"

	                For Each p In aspParams
	                    If Not p.ParameterName.StartsWith("@") Then
	                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
	                    End If

	                    If TypeOf p.Value Is String Then
	                        lstSQLFilter.Add("[" & p.ParameterName.Trim(New [Char]() {"@"c}) & "] LIKE " & p.ParameterName)
	                    Else
	                        lstSQLFilter.Add("[" & p.ParameterName.Trim(New [Char]() {"@"c}) & "] = " & p.ParameterName)
	                    End If
	                Next

	                If lstSQLFilter.Count > 0 Then
	                    strSQL &= " WHERE " & Join(lstSQLFilter.ToArray(), " AND ")
	                End If

	                ' strOrderBy must be a column list.
	                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

	                Using cmdSQL As New SqlCommand(strSQL, scConnection, stTransaction)
	                    cmdSQL.CommandTimeout = 60
	                    cmdSQL.Parameters.AddRange(aspParams)

	                    Using daAdapter As New SqlDataAdapter(cmdSQL)
	                        daAdapter.Fill(dsDataSet, "xPrivilege")
	                    End Using
	                End Using
	            Catch ex As Threading.ThreadAbortException
	                Trace.Exception(ex)
	                Throw
	            Catch ex As Exception
	                Trace.Exception(ex)

	                Throw New ApplicationException("clsDbxPrivilege.Fill: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
	            End Try
	        End Using
	    End Sub 'Fill

		''' <summary>
	    ''' Fills a dataset with data in table xPrivilege with the given PrimaryKey
	    ''' </summary>
	    ''' <param name="dsDataSet">The dataset to be populated with the data</param>
	    ''' <param name="guidPrivilegeID">The "PrivilegeID" parameter for filtering the data</param>
	    ''' <remarks>For usage, see the overload</remarks>
	    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPrivilegeID As Guid)
	        Using Trace As New TraceObject
	            Try
					' Fill with the correct filter.
					Dim strSQL = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege] WHERE [PrivilegeID] = @PrivilegeID"

					Using cmdSQL As New SqlCommand(strSQL, scConnection, stTransaction)
						cmdSQL.CommandTimeout = 60

						' AddWithValue infers UniqueIdentifier from the Guid value.
						cmdSQL.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)

							Using daAdapter As New SqlDataAdapter(cmdSQL)
								daAdapter.Fill(dsDataSet, "xPrivilege")
							End Using
					End Using
				Catch ex As Threading.ThreadAbortException
					Trace.Exception(ex)
					Throw
				Catch ex As Exception
					Trace.Exception(ex)

					Throw New ApplicationException("clsDbxPrivilege.Fill: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
	            End Try
	        End Using
	    End Sub 'Fill

		''' <summary>
		''' Deletes a row from the "xPrivilege" table
		''' </summary>
		''' <param name="guidPrivilegeID">The PrivilegeID primary key</param>
		Friend Shared Sub Delete(ByVal guidPrivilegeID As Guid)
			Using Trace As New TraceObject
				Try
					' Delete with the primary key(s)
					Dim strSQL = "DELETE FROM [xPrivilege] WHERE [PrivilegeID] = @PrivilegeID"

					' This overload uses its own connection, so the delete is never part of a
					' caller's transaction and commits by itself.
					Using scConnection As New SqlConnection(g_strConnectionString)
						scConnection.Open()

						Using cmdSQL As New SqlCommand(strSQL, scConnection)
							cmdSQL.CommandTimeout = 60

							cmdSQL.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)

							' Deleting a key that does not exist affects zero rows and raises no
							' error.
							cmdSQL.ExecuteNonQuery()
						End Using

						scConnection.Close()
					End Using
				Catch ex As Threading.ThreadAbortException
					Trace.Exception(ex)
					Throw
				Catch ex As Exception
					Trace.Exception(ex)

					Throw New ApplicationException("clsDbxPrivilege.Delete: Error deleting data from table ""xPrivilege"": " & ex.Message, ex)
				End Try
			End Using
		End Sub 'Delete

		''' <summary>
	    ''' Deletes row(s) from the "xPrivilege" table
	    ''' </summary>
	    ''' <param name="aspParams">Variable number of filter parameters</param>
	    ''' <remarks>For usage, see the overload</remarks>
	    Friend Shared Sub Delete(ByVal ParamArray aspParams As SqlParameter())
	        Using Trace As New TraceObject
	            Try
				    Dim strSQL As String
	                Dim p As SqlParameter
	                Dim lstSQLFilter As New List(Of String)

				    strSQL = "DELETE FROM [xPrivilege]"

					' This overload uses its own connection, so the delete is never part of a
					' caller's transaction.
					Using scConnection As New SqlConnection(g_strConnectionString)
						scConnection.Open()

						For Each p In aspParams
					        If Not p.ParameterName.StartsWith("@") Then
					            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
					        End If
					        lstSQLFilter.Add("[" & p.ParameterName.Trim(New [Char]() {"@"c}) & "] = " & p.ParameterName)
					    Next

					    ' With no parameters no WHERE clause is added, so the statement deletes
					    ' every row in xPrivilege.
					    If lstSQLFilter.Count > 0 Then
					        strSQL &= " WHERE " & Join(lstSQLFilter.ToArray(), " AND ")
					    End If

				    	Using cmdSQL As New SqlCommand(strSQL, scConnection)
				        	cmdSQL.CommandTimeout = 60
				        	cmdSQL.Parameters.AddRange(aspParams)
					        cmdSQL.ExecuteNonQuery()
						End Using

						scConnection.Close()
				    End Using
		        Catch ex As Threading.ThreadAbortException
	                Trace.Exception(ex)
	                Throw
	            Catch ex As Exception
	                Trace.Exception(ex)
					Throw New ApplicationException("clsDbxPrivilege.Delete: Error deleting data from table ""xPrivilege"": " & ex.Message, ex)
		        End Try
		    End Using
	    End Sub 'Delete

		''' <summary>
		''' Deletes a row from the "xPrivilege" table
		''' </summary>
		''' <param name="scConnection"></param>
		''' <param name="guidPrivilegeID">The PrivilegeID primary key</param>
		Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal guidPrivilegeID As Guid)
			Using Trace As New TraceObject
				Try
					' Delete with the primary key(s)
					Dim strSQL = "DELETE FROM [xPrivilege] WHERE [PrivilegeID] = @PrivilegeID"

					' The connection must already be open. No transaction is set on this command,
					' so execution throws if the connection has a pending transaction; use the
					' overload that takes stTransaction.
					Using cmdSQL As New SqlCommand(strSQL, scConnection)
						cmdSQL.CommandTimeout = 60

						cmdSQL.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)

						cmdSQL.ExecuteNonQuery()
					End Using

				Catch ex As Threading.ThreadAbortException
					Trace.Exception(ex)
					Throw
				Catch ex As Exception
					Trace.Exception(ex)

					Throw New ApplicationException("clsDbxPrivilege.Delete: Error deleting data from table ""xPrivilege"": " & ex.Message, ex)
				End Try
			End Using
		End Sub 'Delete

		''' <summary>
	    ''' Deletes row(s) from the "xPrivilege" table
	    ''' </summary>
	    ''' <param name="scConnection">SqlConnection object to use</param>
	    ''' <param name="aspParams">Variable number of filter parameters</param>
	    ''' <remarks>For usage, see the overload</remarks>
	    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter())
	        Using Trace As New TraceObject
	            Try
				    Dim strSQL As String
	                Dim p As SqlParameter
	                Dim lstSQLFilter As New List(Of String)

				    strSQL = "DELETE FROM [xPrivilege]"

					For Each p In aspParams
				        If Not p.ParameterName.StartsWith("@") Then
				            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
				        End If
				        lstSQLFilter.Add("[" & p.ParameterName.Trim(New [Char]() {"@"c}) & "] = " & p.ParameterName)
				    Next

				    ' With no parameters no WHERE clause is added, so the statement deletes every
				    ' row in xPrivilege.
				    If lstSQLFilter.Count > 0 Then
				        strSQL &= " WHERE " & Join(lstSQLFilter.ToArray(), " AND ")
				    End If

					' The connection must already be open, and it must have no pending
					' transaction, because none is set on the command.
					Using cmdSQL As New SqlCommand(strSQL, scConnection)
						cmdSQL.CommandTimeout = 60
						cmdSQL.Parameters.AddRange(aspParams)

						cmdSQL.ExecuteNonQuery()
					End Using
		        Catch ex As Threading.ThreadAbortException
	                Trace.Exception(ex)
	                Throw
	            Catch ex As Exception
	                Trace.Exception(ex)

					Throw New ApplicationException("clsDbxPrivilege.Delete: Error deleting data from table ""xPrivilege"": " & ex.Message, ex)
		        End Try
		    End Using
	    End Sub 'Delete

		''' <summary>
	    ''' Deletes a row from the "xPrivilege" table
	    ''' </summary>
	    ''' <param name="scConnection"></param>
	    ''' <param name="stTransaction"></param>
	    ''' <param name="guidPrivilegeID">The PrivilegeID primary key</param>
	    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPrivilegeID As Guid)
	        Using Trace As New TraceObject
	            Try
				    ' Delete with the primary key(s)
				    Dim strSQL = "DELETE FROM [xPrivilege] WHERE [PrivilegeID] = @PrivilegeID"

				    ' The connection must already be open. stTransaction must be its pending
				    ' transaction, or Nothing if there is none.
				    Using cmdSQL As New SqlCommand(strSQL, scConnection, stTransaction)
				        cmdSQL.CommandTimeout = 60

				        cmdSQL.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)

				        cmdSQL.ExecuteNonQuery()
				    End Using
		        Catch ex As Threading.ThreadAbortException
	                Trace.Exception(ex)
	                Throw
	            Catch ex As Exception
	                Trace.Exception(ex)

					Throw New ApplicationException("clsDbxPrivilege.Delete: Error deleting data from table ""xPrivilege"": " & ex.Message, ex)
		        End Try
		    End Using
	    End Sub 'Delete

		''' <summary>
	    ''' Deletes row(s) from the "xPrivilege" table
	    ''' </summary>
	    ''' <param name="scConnection"></param>
	    ''' <param name="stTransaction"></param>
	    ''' <param name="aspParams">Variable number of filter parameters</param>
	    ''' <remarks>For usage, see the overload</remarks>
	    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())
	        Using Trace As New TraceObject
	            Try
				    Dim strSQL As String
	                Dim p As SqlParameter
	                Dim lstSQLFilter As New List(Of String)

				    strSQL = "DELETE FROM [xPrivilege]"

					For Each p In aspParams
				        If Not p.ParameterName.StartsWith("@") Then
				            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
				        End If
				        lstSQLFilter.Add("[" & p.ParameterName.Trim(New [Char]() {"@"c}) & "] = " & p.ParameterName)
				    Next

				    ' With no parameters no WHERE clause is added, so the statement deletes every
				    ' row in xPrivilege.
				    If lstSQLFilter.Count > 0 Then
				        strSQL &= " WHERE " & Join(lstSQLFilter.ToArray(), " AND ")
				    End If

					Using cmdSQL As New SqlCommand(strSQL, scConnection, stTransaction)
						cmdSQL.CommandTimeout = 60
						cmdSQL.Parameters.AddRange(aspParams)

						cmdSQL.ExecuteNonQuery()
					End Using
		        Catch ex As Threading.ThreadAbortException
	                Trace.Exception(ex)
	                Throw
	            Catch ex As Exception
	                Trace.Exception(ex)

					Throw New ApplicationException("clsDbxPrivilege.Delete: Error deleting data from table ""xPrivilege"": " & ex.Message, ex)
		        End Try
		    End Using
	    End Sub 'Delete

	    ''' <summary>
	    ''' Looks up a row in a xPrivilegeDataTable
	    ''' </summary>
	    ''' <param name="dtTable">The xPrivilegeDataTable to be searched</param>
	    ''' <param name="aspParams">The variable number of filter parameters</param>
	    ''' <returns>The xPrivilegeRow that matches the filter.  If more than one row matches, returns the first one.  If no rows, returns Nothing.</returns>
	    ''' <remarks>Version 1.0.0 and later</remarks>
	    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtxPrivilege, ByVal ParamArray aspParams As SqlParameter()) As clsDrxPrivilege
	        ' Searches rows already loaded in memory with DataTable.Select and does not touch the
	        ' database. Parameter names without '@' are used as column names.
	        Using Trace As New TraceObject
	            Dim lstFilters As New List(Of String)
	            Try
	                Dim p As SqlParameter
	                Dim adrFound() As clsDrxPrivilege

	                For Each p In aspParams
	                    If Not p.ParameterName.StartsWith("@") Then
	                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
	                    End If
	                    If TypeOf p.Value Is String Then
	                        ' Single quotes are doubled for DataColumn expression syntax: O'Neil
	                        ' becomes 'O''Neil'.
	                        lstFilters.Add(p.ParameterName.Substring(1) & " = '" & CStr(p.Value).Replace("'", "''") & "'")
	                    ElseIf TypeOf p.Value Is Boolean Then
	                        lstFilters.Add(p.ParameterName.Substring(1) & " = " & CStr(CBool(p.Value)))
	                    ElseIf TypeOf p.Value Is DateTime Then
	                        ' Invariant culture gives a month-first date inside #...#, which
	                        ' DataTable expressions expect whatever the machine's regional
	                        ' settings are.
	                        lstFilters.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, p.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", p.Value))
	                    ElseIf IsNumeric(p.Value) Then
	                        ' Invariant formatting keeps a dot as the decimal separator. For
	                        ' example 12.5 stays 12.5 instead of becoming 12,5 on a comma culture,
	                        ' which the expression parser would misread.
	                        lstFilters.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, p.ParameterName.Substring(1) & " = {0}", p.Value))
	                    ElseIf TypeOf p.Value Is Guid Then
	                        lstFilters.Add(p.ParameterName.Substring(1) & " = '" & p.Value.ToString & "'")
	                    Else
	                        ' DBNull, which the Param functions produce for Nothing, reaches this
	                        ' branch and throws, so null values cannot be looked up here. A value
	                        ' of Nothing throws at GetType instead; both are wrapped below.
	                        Throw New ApplicationException("Cannot select by data type '" & p.Value.GetType.ToString & "' on field [" & p.ParameterName.Substring(1) & "]")
	                    End If
	                Next

					' With no parameters the filter is empty and Select returns every row, so the
					' first row it returns is the result.
					adrFound = dtTable.Select(String.Join(" AND ", lstFilters.ToArray()))
					' Check if a row was found.
					If adrFound Is Nothing OrElse adrFound.Length = 0 Then
						Return Nothing
					Else
	                    Return adrFound(0)
	                End If
	            Catch ex As Threading.ThreadAbortException
	                ' ThreadAbortException passes through without logging or wrapping; other
	                ' errors are logged and wrapped.
	                Throw
	            Catch ex As Exception
	                Trace.Exception(ex)
	                Throw New ApplicationException("clsDbxPrivilege.LookupDataRowFromTable: Error filtering data in table ""xPrivilege"": " & ex.Message, ex)
	            End Try
	        End Using
	    End Function 'LookupDataRowFromTable

		''' <summary>
	    ''' Looks up a row or rows in an xPrivilegeDataTable
	    ''' </summary>
	    ''' <param name="dtTable">The xPrivilegeDataTable to be searched</param>
	    ''' <param name="aspParams">The variable number of filter parameters</param>
	    ''' <returns>A new xPrivilegeDataTable containing the matched rows.  If no rows match, returns empty table.</returns>
	    ''' <remarks>Version 1.0.0 and later</remarks>
	    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtxPrivilege, ByVal ParamArray aspParams As SqlParameter()) As clsDtxPrivilege
	        Using trace As New TraceObject
	            Dim lstFilters As New List(Of String)
	            Try
	                Dim p As SqlParameter
	                Dim drPrivilege As clsDrxPrivilege
	                Dim adrFound() As clsDrxPrivilege
	                ' The result is always a new table, even when nothing matches; the caller owns
	                ' it.
	                Dim dtPrivilege As New clsDtxPrivilege

	                For Each p In aspParams
	                    If Not p.ParameterName.StartsWith("@") Then
	                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
	                    End If
	                    If TypeOf p.Value Is String Then
	                        lstFilters.Add(p.ParameterName.Substring(1) & " = '" & CStr(p.Value).Replace("'", "''") & "'")
	                    ElseIf TypeOf p.Value Is Boolean Then
	                        lstFilters.Add(p.ParameterName.Substring(1) & " = " & CStr(CBool(p.Value)))
	                    ElseIf TypeOf p.Value Is DateTime Then
	                        lstFilters.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, p.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", p.Value))
	                    ElseIf IsNumeric(p.Value) Then
	                        lstFilters.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, p.ParameterName.Substring(1) & " = {0}", p.Value))
	                    ElseIf TypeOf p.Value Is Guid Then
	                        lstFilters.Add(p.ParameterName.Substring(1) & " = '" & p.Value.ToString & "'")
	                    Else
	                        ' As above, DBNull values end here and throw, and a value of Nothing
	                        ' fails at GetType.
	                        Throw New ApplicationException("Cannot select by data type '" & p.Value.GetType.ToString & "' on field [" & p.ParameterName.Substring(1) & "]")
	                    End If
	                Next

	                ' An empty filter returns every row, so the result is then a copy of the whole
	                ' table.
	                adrFound = dtTable.Select(String.Join(" AND ", lstFilters.ToArray()))
	                If adrFound IsNot Nothing Then
						For Each drPrivilege In adrFound
							' ImportRow copies values and row state into the new table, so edits
							' to the result do not affect dtTable.
							dtPrivilege.ImportRow(drPrivilege)
						Next
					End If
	                Return dtPrivilege
	            Catch ex As Threading.ThreadAbortException
	                Throw
	            Catch ex As Exception
	                trace.Exception(ex)
	                Throw New ApplicationException("clsDbxPrivilege.LookupDataTableFromTable: Error filtering data in table ""xPrivilege"": " & ex.Message, ex)
	            End Try
	        End Using
	    End Function 'LookupDataTableFromTable

		''' <summary>
	    ''' Creates a parameter object of SqlParameter type for field PrivilegeID
	    ''' </summary>
	    ''' <param name="guidPrivilegeID">Value to be assigned to the parameter</param>
	    ''' <remarks>Version 1.0.0 and later</remarks>
	    Friend Shared Function ParamPrivilegeID(ByVal guidPrivilegeID As Guid) As SqlParameter
	        Dim prmPrivilegeID As New SqlParameter
	        With prmPrivilegeID
	            .ParameterName = "@PrivilegeID"
	            .SqlDbType = SqlDbType.UniqueIdentifier
	            .Value = guidPrivilegeID
	        End With
	        Return prmPrivilegeID
	    End Function 'ParamPrivilegeID

		''' <summary>
	    ''' Creates a parameter object of SqlParameter type for field AccessID
	    ''' </summary>
	    ''' <param name="decAccessID">Value to be assigned to the parameter</param>
	    ''' <remarks>Version 1.0.0 and later</remarks>
	    Friend Shared Function ParamAccessID(ByVal decAccessID As Decimal?) As SqlParameter
	        Dim prmAccessID As New SqlParameter
	        With prmAccessID
	            .ParameterName = "@AccessID"
	            .SqlDbType = SqlDbType.Decimal
	            ' Nothing and an empty Nullable are the same case here; either becomes
	            ' DBNull.Value.
	            If decAccessID Is Nothing OrElse decAccessID.HasValue = False Then
	                .Value = System.DBNull.Value
	            Else
	                .Value = CDec(decAccessID)
	                End If
	        End With
	        Return prmAccessID
	    End Function 'ParamAccessID

		''' <summary>
	    ''' Creates a parameter object of SqlParameter type for field AccessDescription
	    ''' </summary>
	    ''' <param name="strAccessDescription">Value to be assigned to the parameter</param>
	    ''' <remarks>Version 1.0.0 and later</remarks>
	    Friend Shared Function ParamAccessDescription(ByVal strAccessDescription As String) As SqlParameter
	        Dim prmAccessDescription As New SqlParameter
	        With prmAccessDescription
	            .ParameterName = "@AccessDescription"
	            .SqlDbType = SqlDbType.NVarChar
	            ' Only Nothing becomes DBNull; an empty string is sent as an empty string.
	            If strAccessDescription Is Nothing Then
	                .Value = System.DBNull.Value
	            Else
	                .Value = CStr(strAccessDescription)
	            End If
	        End With
	        Return prmAccessDescription
	    End Function 'ParamAccessDescription

		''' <summary>
	    ''' Creates a paramter for use in LIKE comarisons
	    ''' </summary>
	    ''' <param name="strAccessDescription">Value to be assigned to the parameter</param>
	    ''' <remarks>Version 1.0.0 and later</remarks>
	    Friend Shared Function LikeParamAccessDescription(ByVal strAccessDescription As String) As SqlParameter
	        Dim prmAccessDescription As New SqlParameter
	        With prmAccessDescription
	            .ParameterName = "@AccessDescription"
	            .SqlDbType = SqlDbType.NVarChar
	            ' Wraps the text for a contains match and escapes % so it matches literally: "50%"
	            ' becomes "%50[%]%". The value must not be Nothing, because Replace is called on
	            ' it directly.
	            .Value = "%" & strAccessDescription.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
	        End With
	        Return prmAccessDescription
	    End Function 'LikeParamAccessDescription

		''' <summary>
	    ''' Creates a parameter object of SqlParameter type for field AccessInsert
	    ''' </summary>
	    ''' <param name="blnAccessInsert">Value to be assigned to the parameter</param>
	    ''' <remarks>Version 1.0.0 and later</remarks>
	    Friend Shared Function ParamAccessInsert(ByVal blnAccessInsert As Boolean?) As SqlParameter
	        Dim prmAccessInsert As New SqlParameter
	        With prmAccessInsert
	            .ParameterName = "@AccessInsert"
	            .SqlDbType = SqlDbType.Bit
	            ' An empty Nullable becomes DBNull.Value. As an "=" filter it matches no rows, and
	            ' the lookup functions reject it.
	            If blnAccessInsert Is Nothing OrElse blnAccessInsert.HasValue = False Then
	                .Value = System.DBNull.Value
	            Else
	                .Value = CBool(blnAccessInsert)
	                End If
	        End With
	        Return prmAccessInsert
	    End Function 'ParamAccessInsert

		''' <summary>
	    ''' Creates a parameter object of SqlParameter type for field AccessUpdate
	    ''' </summary>
	    ''' <param name="blnAccessUpdate">Value to be assigned to the parameter</param>
	    ''' <remarks>Version 1.0.0 and later</remarks>
	    Friend Shared Function ParamAccessUpdate(ByVal blnAccessUpdate As Boolean?) As SqlParameter
	        Dim prmAccessUpdate As New SqlParameter
	        With prmAccessUpdate
	            .ParameterName = "@AccessUpdate"
	            .SqlDbType = SqlDbType.Bit
	            If blnAccessUpdate Is Nothing OrElse blnAccessUpdate.HasValue = False Then
	                .Value = System.DBNull.Value
	            Else
	                .Value = CBool(blnAccessUpdate)
	                End If
	        End With
	        Return prmAccessUpdate
	    End Function 'ParamAccessUpdate

		''' <summary>
	    ''' Creates a parameter object of SqlParameter type for field AccessDelete
	    ''' </summary>
	    ''' <param name="blnAccessDelete">Value to be assigned to the parameter</param>
	    ''' <remarks>Version 1.0.0 and later</remarks>
	    Friend Shared Function ParamAccessDelete(ByVal blnAccessDelete As Boolean?) As SqlParameter
	        Dim prmAccessDelete As New SqlParameter
	        With prmAccessDelete
	            .ParameterName = "@AccessDelete"
	            .SqlDbType = SqlDbType.Bit
	            If blnAccessDelete Is Nothing OrElse blnAccessDelete.HasValue = False Then
	                .Value = System.DBNull.Value
	            Else
	                .Value = CBool(blnAccessDelete)
	                End If
	        End With
	        Return prmAccessDelete
	    End Function 'ParamAccessDelete

		''' <summary>
	    ''' Creates a parameter object of SqlParameter type for field AccessView
	    ''' </summary>
	    ''' <param name="blnAccessView">Value to be assigned to the parameter</param>
	    ''' <remarks>Version 1.0.0 and later</remarks>
	    Friend Shared Function ParamAccessView(ByVal blnAccessView As Boolean?) As SqlParameter
	        Dim prmAccessView As New SqlParameter
	        With prmAccessView
	            .ParameterName = "@AccessView"
	            .SqlDbType = SqlDbType.Bit
	            If blnAccessView Is Nothing OrElse blnAccessView.HasValue = False Then
	                .Value = System.DBNull.Value
	            Else
	                .Value = CBool(blnAccessView)
	                End If
	        End With
	        Return prmAccessView
	    End Function 'ParamAccessView

		''' <summary>
	    ''' Creates a parameter object of SqlParameter type for field AccessIsActive
	    ''' </summary>
	    ''' <param name="blnAccessIsActive">Value to be assigned to the parameter</param>
	    ''' <remarks>Version 1.0.0 and later</remarks>
	    Friend Shared Function ParamAccessIsActive(ByVal blnAccessIsActive As Boolean?) As SqlParameter
	        Dim prmAccessIsActive As New SqlParameter
	        With prmAccessIsActive
	            .ParameterName = "@AccessIsActive"
	            .SqlDbType = SqlDbType.Bit
	            If blnAccessIsActive Is Nothing OrElse blnAccessIsActive.HasValue = False Then
	                .Value = System.DBNull.Value
	            Else
	                .Value = CBool(blnAccessIsActive)
	                End If
	        End With
	        Return prmAccessIsActive
	    End Function 'ParamAccessIsActive

End Class
