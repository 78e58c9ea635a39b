' Reads rows of the Operator table into typed operator datasets, tables or single rows, always
' selecting the same eleven columns. Filters are built from SqlParameter objects: each parameter
' name minus its "@" becomes the column name, and the conditions are joined with AND. The "Like"
' variants compare string values with LIKE and all other values with "="; the "Sort" variants
' append an ORDER BY that ValidateOperatorOrderBy checks first. Only GetRecordLike opens its own
' connection from g_strConnectionString; the rest run on a connection the caller owns and keeps.
' Each query method logs failures through a trace object and rethrows them wrapped in an
' ApplicationException, except ThreadAbortException, which passes through unchanged.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbOperator

#Region "Internal Shared Methods - Data Access Methods"

	Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsOperator
		' The trace object spans the whole call, so both the success and the failure paths are
		' recorded before it is disposed.
		Using oTrace = New modPerformance.TraceObject
			Try
				' Define the SQL query string:
				Dim lstParamNames As New List(Of String)
				Dim strCmdSelect As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"
				' The loop only reads the parameters to build the WHERE text; the same objects are
				' then added to the command, so their names must match the placeholders built
				' here.
				For Each aParam As SqlParameter In aspParams
					' The name serves both as the placeholder and, after trimming, as the column
					' name. Without the "@" the placeholder would not bind. This exception is
					' raised inside the Try, so the general catch wraps it again.
					If Not aParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aParam.ParameterName)
					End If
					' A value of Nothing or DBNull is not a String, so it takes the "=" branch.
					If TypeOf aParam.Value Is String Then
						' Any wildcards such as % must already be in the value. A value with none
						' matches much like equality.
						lstParamNames.Add("[" & aParam.ParameterName.Trim("@"c) & "] LIKE " & aParam.ParameterName)
					Else
						lstParamNames.Add("[" & aParam.ParameterName.Trim("@"c) & "] = " & aParam.ParameterName)
					End If
				Next
				' An empty ParamArray leaves the query without a WHERE clause, so every row is
				' read.
				If lstParamNames.Count > 0 Then
					strCmdSelect &= " WHERE " & Join(lstParamNames.ToArray, " AND ")
				End If

				' Create Sql Connection
				Using scConnection As New SqlConnection(g_strConnectionString)
					' Open the connection.
					scConnection.Open()

					' Create Sql Command
					Using scCommand As New SqlCommand(strCmdSelect, scConnection)
						' Every query in this file allows 60 seconds before the command times out.
						scCommand.CommandTimeout = 60

						' Bind the parameter to the value in the command
						scCommand.Parameters.AddRange(aspParams)

						' Create Sql Adapter
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							' Fill the dataset.
							GetRecordLike = New clsDsOperator
							' Fill loads rows into the dataset's "Operator" table. The dataset is
							' returned to the caller, who then owns it.
							sdaAdapter.Fill(GetRecordLike, "Operator")
						End Using 'daAdapter
					End Using 'scCommand
					' Dispose at the end of the Using would also close the connection; this
					' explicit Close just happens earlier.
					scConnection.Close()
				End Using 'scConnection
			Catch ex As Threading.ThreadAbortException
				' The abort is logged and rethrown as is, so it is not hidden inside an
				' ApplicationException.
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				' The original exception is kept as InnerException, and its message is appended to
				' the new one.
				Throw New ApplicationException("clsDbOperator.GetRecord: Error retrieving data from table ""Operator"": " & ex.Message, ex)
			End Try
		End Using 'oTrace
	End Function

	''' <summary>
	''' Returns the first row the server sends back from the whole table, with no ordering, or
	''' Nothing when the table is empty. The connection belongs to the caller and is not closed
	''' here.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDbOperator.clsDrOperator
		Using oTrace = New modPerformance.TraceObject
			' Starts as Nothing so that an empty result returns Nothing instead of failing.
			Dim oDataRow As clsDbOperator.clsDrOperator = Nothing
			Try
				' Define the SQL query string:
				Dim strCmdSelect As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

				' Create Sql Command
				Using scCommand As New SqlCommand(strCmdSelect, scConnection)
					scCommand.CommandTimeout = 60

					' Create Sql Adapter
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						' Fill the dataset.
						Using dtOperator As New clsDtOperator
							' SqlDataAdapter.Fill opens the connection if it is closed and closes
							' it again afterwards. An open connection is left open.
							sdaAdapter.Fill(dtOperator)
							If dtOperator.Rows.Count > 0 Then
								' The row is taken from the typed table before the Using block
								' ends. The cast works because clsDtOperator produces
								' clsDrOperator rows.
								oDataRow = CType(dtOperator.Rows(0), clsDbOperator.clsDrOperator)
							End If
						End Using 'dtOperator
					End Using 'daAdapter
				End Using 'scCommand
			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperator.GetDataRow: Error retrieving data from table ""Operator"": " & ex.Message, ex)
			End Try

			' Reached only on success; every failure leaves the method through the Throw
			' statements above.
			Return oDataRow
		End Using 'oTrace
	End Function

	''' <summary>
	''' Same filter building as GetDataRowLike, but every value, strings included, is compared with
	''' "=". Only the first matching row is returned, or Nothing.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbOperator.clsDrOperator
		Using oTrace = New modPerformance.TraceObject
			Dim oDataRow As clsDbOperator.clsDrOperator = Nothing
			Try
				' Define the SQL query string:
				Dim lstParamNames As New List(Of String)
				Dim strCmdSelect As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"
				For Each aParam As SqlParameter In aspParams
					If Not aParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aParam.ParameterName)
					End If
					' Unlike the Like variants, there is no type test here. A string such as "Sm%"
					' is matched literally.
					lstParamNames.Add("[" & aParam.ParameterName.Trim("@"c) & "] = " & aParam.ParameterName)
				Next
				If lstParamNames.Count > 0 Then
					strCmdSelect &= " WHERE " & Join(lstParamNames.ToArray, " AND ")
				End If

				' Create Sql Command
				Using scCommand As New SqlCommand(strCmdSelect, scConnection)
					scCommand.CommandTimeout = 60

					' Bind the parameter to the value in the command
					scCommand.Parameters.AddRange(aspParams)

					' Create Sql Adapter
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						' Fill the dataset.
						Using dtOperator As New clsDtOperator
							sdaAdapter.Fill(dtOperator)
							If dtOperator.Rows.Count > 0 Then
								oDataRow = CType(dtOperator.Rows(0), clsDbOperator.clsDrOperator)
							End If
						End Using 'dtOperator
					End Using 'daAdapter
				End Using 'scCommand
			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperator.GetDataRow: Error retrieving data from table ""Operator"": " & ex.Message, ex)
			End Try

			Return oDataRow
		End Using 'oTrace
	End Function

	''' <summary>
	''' Filters like GetRecordLike (LIKE for strings, "=" for everything else) but uses the caller's
	''' connection and returns only the first matching row, or Nothing when nothing matches.
	''' </summary>
	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbOperator.clsDrOperator
		Using oTrace = New modPerformance.TraceObject
			Dim oDataRow As clsDbOperator.clsDrOperator = Nothing
			Try
				' Define the SQL query string:
				Dim lstParamNames As New List(Of String)
				Dim strCmdSelect As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"
				For Each aParam As SqlParameter In aspParams
					If Not aParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aParam.ParameterName)
					End If
					' A value that is Nothing or DBNull is not a String, so it falls through to
					' "=".
					If TypeOf aParam.Value Is String Then
						lstParamNames.Add("[" & aParam.ParameterName.Trim("@"c) & "] LIKE " & aParam.ParameterName)
					Else
						lstParamNames.Add("[" & aParam.ParameterName.Trim("@"c) & "] = " & aParam.ParameterName)
					End If
				Next
				If lstParamNames.Count > 0 Then
					strCmdSelect &= " WHERE " & Join(lstParamNames.ToArray, " AND ")
				End If

				' Create Sql Command
				Using scCommand As New SqlCommand(strCmdSelect, scConnection)
					scCommand.CommandTimeout = 60

					' Bind the parameter to the value in the command
					scCommand.Parameters.AddRange(aspParams)

					' Create Sql Adapter
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						' Fill the dataset.
						Using dtOperator As New clsDtOperator
							sdaAdapter.Fill(dtOperator)
							If dtOperator.Rows.Count > 0 Then
								oDataRow = CType(dtOperator.Rows(0), clsDbOperator.clsDrOperator)
							End If
						End Using 'dtOperator
					End Using 'daAdapter
				End Using 'scCommand
			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				' The message names GetDataRow, so log text alone does not show which overload
				' failed.
				Throw New ApplicationException("clsDbOperator.GetDataRow: Error retrieving data from table ""Operator"": " & ex.Message, ex)
			End Try

			Return oDataRow
		End Using 'oTrace
	End Function

	''' <summary>
	''' Looks a row up by fldOperatorCode. AddWithValue infers the parameter type from the Short
	''' argument (SmallInt). The first row returned, or Nothing, is the result.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal shtfldOperatorCode As Short) As clsDbOperator.clsDrOperator
		Using oTrace = New modPerformance.TraceObject
			Dim oDataRow As clsDbOperator.clsDrOperator = Nothing
			Try
				' Define the SQL query string:
				Dim strCmdSelect As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator] WHERE [fldOperatorCode] = @fldOperatorCode"

				' Create Sql Command
				Using scCommand As New SqlCommand(strCmdSelect, scConnection)
					' The query text is fixed here, so no column name comes from caller input.
					scCommand.CommandTimeout = 60

					' Bind the parameter to the value in the command
					scCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)

					' Create Sql Adapter
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						' Fill the dataset.
						Using dtOperator As New clsDtOperator
							sdaAdapter.Fill(dtOperator)
							If dtOperator.Rows.Count > 0 Then
								oDataRow = CType(dtOperator.Rows(0), clsDbOperator.clsDrOperator)
							End If
						End Using 'dtOperator
					End Using 'daAdapter
				End Using 'scCommand
			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperator.GetDataRow: Error retrieving data from table ""Operator"": " & ex.Message, ex)
			End Try

			Return oDataRow
		End Using 'oTrace
	End Function

	''' <summary>
	''' Returns every row of the table in the order the server sends them. An empty table gives an
	''' empty clsDtOperator, not Nothing.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDbOperator.clsDtOperator
		Using oTrace = New modPerformance.TraceObject
			Try
				' Define the SQL query string:
				Dim strCmdSelect As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

				' Create Sql Command
				Using scCommand As New SqlCommand(strCmdSelect, scConnection)
					scCommand.CommandTimeout = 60

					' Create Sql Adapter
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						' Fill the dataset.
						GetDataTable = New clsDtOperator
						' The function's own return variable is filled directly. If Fill throws,
						' the catch blocks raise an exception instead of returning it.
						sdaAdapter.Fill(GetDataTable)
					End Using 'daAdapter
				End Using 'scCommand
			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperator.GetDataTable: Error retrieving data from table ""Operator"": " & ex.Message, ex)
			End Try
		End Using 'oTrace
	End Function

	''' <summary>
	''' The sort text is checked by ValidateOperatorOrderBy before it is joined to the query.
	''' Because the check runs inside the Try, a rejected sort order comes back wrapped in the
	''' "Error retrieving data" ApplicationException.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDbOperator.clsDtOperator
		Using oTrace = New modPerformance.TraceObject
			Try
				' Define the SQL query string:
				Dim strCmdSelect As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator] ORDER BY " & ValidateOperatorOrderBy(strOrderBy)

				' Create Sql Command
				Using scCommand As New SqlCommand(strCmdSelect, scConnection)
					scCommand.CommandTimeout = 60

					' Create Sql Adapter
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						' Fill the dataset.
						GetDataTableSort = New clsDtOperator
						sdaAdapter.Fill(GetDataTableSort)
					End Using 'daAdapter
				End Using 'scCommand
			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperator.GetDataTable: Error retrieving data from table ""Operator"": " & ex.Message, ex)
			End Try
		End Using 'oTrace
	End Function

	''' <summary>
	''' Returns all rows whose columns equal the given parameter values, using "=" for strings too.
	''' With no parameters every row is returned.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbOperator.clsDtOperator
		Using oTrace = New modPerformance.TraceObject
			Try
				' Define the SQL query string:
				Dim lstParamNames As New List(Of String)
				Dim strCmdSelect As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"
				For Each aParam As SqlParameter In aspParams
					If Not aParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aParam.ParameterName)
					End If
					lstParamNames.Add("[" & aParam.ParameterName.Trim("@"c) & "] = " & aParam.ParameterName)
				Next
				If lstParamNames.Count > 0 Then
					strCmdSelect &= " WHERE " & Join(lstParamNames.ToArray, " AND ")
				End If

				' Create Sql Command
				Using scCommand As New SqlCommand(strCmdSelect, scConnection)
					scCommand.CommandTimeout = 60

					' Bind the parameters to the values in the command
					scCommand.Parameters.AddRange(aspParams)

					' Create Sql Adapter
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						' Fill the dataset.
						GetDataTable = New clsDtOperator
						sdaAdapter.Fill(GetDataTable)
					End Using 'daAdapter
				End Using 'scCommand
			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperator.GetDataTable: Error retrieving data from table ""Operator"": " & ex.Message, ex)
			End Try
		End Using 'oTrace
	End Function

	''' <summary>
	''' Combines the equality filter with a checked ORDER BY. The strOrderBy argument comes first
	''' because a ParamArray must be the last parameter.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbOperator.clsDtOperator
		Using oTrace = New modPerformance.TraceObject
			Try
				' Define the SQL query string:
				Dim lstParamNames As New List(Of String)
				Dim strCmdSelect As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"
				For Each aParam As SqlParameter In aspParams
					If Not aParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aParam.ParameterName)
					End If
					lstParamNames.Add("[" & aParam.ParameterName.Trim("@"c) & "] = " & aParam.ParameterName)
				Next
				If lstParamNames.Count > 0 Then
					strCmdSelect &= " WHERE " & Join(lstParamNames.ToArray, " AND ")
				End If
				' ORDER BY is appended only after the WHERE clause has been added, because SQL
				' requires it to follow WHERE.
				strCmdSelect &= " ORDER BY " & ValidateOperatorOrderBy(strOrderBy)

				' Create Sql Command
				Using scCommand As New SqlCommand(strCmdSelect, scConnection)
					scCommand.CommandTimeout = 60

					' Bind the parameters to the values in the command
					scCommand.Parameters.AddRange(aspParams)

					' Create Sql Adapter
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						' Fill the dataset.
						GetDataTableSort = New clsDtOperator
						sdaAdapter.Fill(GetDataTableSort)
					End Using 'daAdapter
				End Using 'scCommand
			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperator.GetDataTable: Error retrieving data from table ""Operator"": " & ex.Message, ex)
			End Try
		End Using 'oTrace
	End Function

	''' <summary>
	''' Returns all matching rows, using LIKE for string values and "=" for the others, with no
	''' ordering.
	''' </summary>
	Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbOperator.clsDtOperator
		Using oTrace = New modPerformance.TraceObject
			Try
				' Define the SQL query string:
				Dim lstParamNames As New List(Of String)
				Dim strCmdSelect As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"
				For Each aParam As SqlParameter In aspParams
					If Not aParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aParam.ParameterName)
					End If
					' The choice is made per parameter, so a single call can mix LIKE and "="
					' conditions.
					If TypeOf aParam.Value Is String Then
						lstParamNames.Add("[" & aParam.ParameterName.Trim("@"c) & "] LIKE " & aParam.ParameterName)
					Else
						lstParamNames.Add("[" & aParam.ParameterName.Trim("@"c) & "] = " & aParam.ParameterName)
					End If
				Next
				If lstParamNames.Count > 0 Then
					strCmdSelect &= " WHERE " & Join(lstParamNames.ToArray, " AND ")
				End If

				' Create Sql Command
				Using scCommand As New SqlCommand(strCmdSelect, scConnection)
					scCommand.CommandTimeout = 60

					' Bind the parameters to the values in the command
					scCommand.Parameters.AddRange(aspParams)

					' Create Sql Adapter
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						' Fill the dataset.
						GetDataTableLike = New clsDtOperator
						sdaAdapter.Fill(GetDataTableLike)
					End Using 'daAdapter
				End Using 'scCommand
			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperator.GetDataTable: Error retrieving data from table ""Operator"": " & ex.Message, ex)
			End Try
		End Using 'oTrace
	End Function

	''' <summary>
	''' Like GetDataTableLike, but with a checked ORDER BY after the WHERE clause. For example,
	''' "[fldOperatorName] ASC" sorts the LIKE matches by name.
	''' </summary>
	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbOperator.clsDtOperator
		Using oTrace = New modPerformance.TraceObject
			Try
				' Define the SQL query string:
				Dim lstParamNames As New List(Of String)
				Dim strCmdSelect As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"
				For Each aParam As SqlParameter In aspParams
					If Not aParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aParam.ParameterName)
					End If
					If TypeOf aParam.Value Is String Then
						lstParamNames.Add("[" & aParam.ParameterName.Trim("@"c) & "] LIKE " & aParam.ParameterName)
					Else
						lstParamNames.Add("[" & aParam.ParameterName.Trim("@"c) & "] = " & aParam.ParameterName)
					End If
				Next
				If lstParamNames.Count > 0 Then
					strCmdSelect &= " WHERE " & Join(lstParamNames.ToArray, " AND ")
				End If
				' The sort text goes into the SQL as written after validation. Only its shape is
				' checked, so an unknown column name fails on the server and is then wrapped by
				' the catch below.
				strCmdSelect &= " ORDER BY " & ValidateOperatorOrderBy(strOrderBy)

				' Create Sql Command
				Using scCommand As New SqlCommand(strCmdSelect, scConnection)
					scCommand.CommandTimeout = 60

					' Bind the parameters to the values in the command
					scCommand.Parameters.AddRange(aspParams)

					' Create Sql Adapter
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						' Fill the dataset.
						GetDataTableLikeSort = New clsDtOperator
						sdaAdapter.Fill(GetDataTableLikeSort)
					End Using 'daAdapter
				End Using 'scCommand
			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperator.GetDataTable: Error retrieving data from table ""Operator"": " & ex.Message, ex)
			End Try
		End Using 'oTrace
	End Function

	''' <summary>
	''' Returns a table holding the rows whose fldOperatorCode equals the given Short, rather than a
	''' single row as GetDataRow does.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal shtfldOperatorCode As Short) As clsDbOperator.clsDtOperator
		Using oTrace = New modPerformance.TraceObject
			Try
				' Define the SQL query string:
				Dim strCmdSelect As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator] WHERE [fldOperatorCode] = @fldOperatorCode"

				' Create Sql Command
				Using scCommand As New SqlCommand(strCmdSelect, scConnection)
					scCommand.CommandTimeout = 60

					' Bind the parameter to the value in the command
					scCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)

					' Create Sql Adapter
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						' Fill the dataset.
						GetDataTable = New clsDtOperator
						sdaAdapter.Fill(GetDataTable)
					End Using 'daAdapter
				End Using 'scCommand
			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperator.GetDataTable: Error retrieving data from table ""Operator"": " & ex.Message, ex)
			End Try
		End Using 'oTrace
	End Function

	''' <summary>
	''' The ORDER BY is checked before the query runs, so an invalid sort string throws before any
	''' database call.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal shtfldOperatorCode As Short) As clsDbOperator.clsDtOperator
		Using oTrace = New modPerformance.TraceObject
			Try
				' Define the SQL query string:
				Dim strCmdSelect As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator] WHERE [fldOperatorCode] = @fldOperatorCode ORDER BY " & ValidateOperatorOrderBy(strOrderBy)

				' Create Sql Command
				Using scCommand As New SqlCommand(strCmdSelect, scConnection)
					scCommand.CommandTimeout = 60

					' Bind the parameter to the value in the command
					scCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)

					' Create Sql Adapter
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						' Fill the dataset.
						GetDataTableSort = New clsDtOperator
						sdaAdapter.Fill(GetDataTableSort)
					End Using 'daAdapter
				End Using 'scCommand
			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperator.GetDataTable: Error retrieving data from table ""Operator"": " & ex.Message, ex)
			End Try
		End Using 'oTrace
	End Function

	''' <summary>
	''' Accepts a comma-separated list of column references, each optionally followed by ASC or
	''' DESC, and returns the text unchanged, without trimming. "[fldOperatorName] DESC,
	''' fldOperatorCode" passes. "fldOperatorName; DROP" fails because ";" matches no part of the
	''' pattern. Nothing, an empty string and whitespace alone all fail, because at least one column
	''' is required.
	''' </summary>
	Private Shared Function ValidateOperatorOrderBy(ByVal strOrderBy As String) As String
		' Only column names with an optional sort direction may be used for sorting
		Const strColumn As String = "(\[[^\]]+\]|\w+)(\.(\[[^\]]+\]|\w+))?(\s+(ASC|DESC))?"
		' The ^ and $ anchors force the whole string to match, not just part of it. IgnoreCase
		' lets "asc" and "Desc" pass as well.
		If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*" & strColumn & "(\s*,\s*" & strColumn & ")*\s*$", RegexOptions.IgnoreCase) Then
			' Every caller runs this inside its Try, so this exception reaches the user as the
			' InnerException of the caller's "Error retrieving data" ApplicationException.
			Throw New ApplicationException("Invalid sort order: " & strOrderBy)
		End If
		Return strOrderBy
	End Function

#End Region

End Class
