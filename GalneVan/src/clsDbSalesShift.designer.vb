Option Explicit On
Option Strict On

Imports System
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports System.Threading

Partial Public NotInheritable Class clsDbSalesShift

	#Region "Methods"
	Friend Shared Function GetDataTableLikeSort(Byval strOrderBy As String, Byval ParamArray aspParams() As SqlParameter) As clsDtSalesShift

		Using tro As TraceObject = New TraceObject()
			Try
				Dim strSql As String
				Dim strSqlParam As List(Of String)
				Dim sSqlParam As SqlParameter
				Dim dtSalesShift As clsDtSalesShift

				If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
					Throw New ArgumentException("Invalid sort order: " & strOrderBy)
				End If

				strSqlParam = New List(Of String)

				strSql = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed]," &
						 " [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"

				For Each sSqlParam In aspParams
					If Not sSqlParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sSqlParam.ParameterName)
					End If
					If TypeOf sSqlParam.Value Is String Then
						strSqlParam.Add("[" & sSqlParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " LIKE " & sSqlParam.ParameterName)
					Else
						strSqlParam.Add("[" & sSqlParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & sSqlParam.ParameterName)
					End If
				Next

				If strSqlParam.Count > 0 Then
					strSql &= " WHERE " & [String].Join(" AND ", strSqlParam.ToArray())
				End If

                strSql &= " ORDER BY " & strOrderBy

                Using cn As SqlConnection = New SqlConnection(modGlobals.g_strConnectionString)
					cn.Open()

                    Using cmd As SqlCommand = New SqlCommand(strSql, cn)
						cmd.CommandTimeout = 60

						cmd.Parameters.AddRange(aspParams)

						Using da As SqlDataAdapter = New SqlDataAdapter(cmd)
							dtSalesShift = New clsDtSalesShift()
							da.Fill(dtSalesShift)
						End Using
					End Using

					cn.Close()
				End Using

				Return dtSalesShift
			Catch ex As ThreadAbortException
				tro.Exception(ex)
				Throw
			Catch ex As Exception
				tro.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.GetDataTable: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
			End Try
		End Using
	End Function


	Friend Shared Function GetDataTable(Byval lngfldSalesShiftID As Long) As clsDtSalesShift

		Using tro As TraceObject = New TraceObject()
			Try
				Dim strSql As String
				Dim dtSalesShift As clsDtSalesShift

				strSql = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed]," &
						 " [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]" &
						 " WHERE [fldSalesShiftID] = @fldSalesShiftID"

                Using cn As SqlConnection = New SqlConnection(modGlobals.g_strConnectionString)
					cn.Open()

                    Using cmd As SqlCommand = New SqlCommand(strSql, cn)
						cmd.CommandTimeout = 60

						cmd.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)

						Using da As SqlDataAdapter = New SqlDataAdapter(cmd)
							dtSalesShift = New clsDtSalesShift()
							da.Fill(dtSalesShift)
						End Using
					End Using

					cn.Close()
				End Using

				Return dtSalesShift
			Catch ex As ThreadAbortException
				tro.Exception(ex)
				Throw
			Catch ex As Exception
				tro.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.GetDataTable: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
			End Try
		End Using
	End Function


	Friend Shared Function GetDataTableSort(Byval strOrderBy As String, Byval lngfldSalesShiftID As Long) As clsDtSalesShift

		Using tro As TraceObject = New TraceObject()
			Try
				Dim strSql As String
				Dim dtSalesShift As clsDtSalesShift

				If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
					Throw New ArgumentException("Invalid sort order: " & strOrderBy)
				End If

				strSql = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed]," &
						 " [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]" &
						 " WHERE [fldSalesShiftID] = @fldSalesShiftID ORDER BY " & strOrderBy

                Using cn As SqlConnection = New SqlConnection(modGlobals.g_strConnectionString)
					cn.Open()

                    Using cmd As SqlCommand = New SqlCommand(strSql, cn)
						cmd.CommandTimeout = 60

						cmd.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)

						Using da As SqlDataAdapter = New SqlDataAdapter(cmd)
							dtSalesShift = New clsDtSalesShift()
							da.Fill(dtSalesShift)
						End Using
					End Using

					cn.Close()
				End Using

				Return dtSalesShift
			Catch ex As ThreadAbortException
				tro.Exception(ex)
				Throw
			Catch ex As Exception
				tro.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.GetDataTable: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
			End Try
		End Using
	End Function


	Friend Shared Function GetDataSet() As clsDsSalesShift

		Using tro As TraceObject = New TraceObject()
			Try
				Dim strSql As String
				Dim dsSalesShift As clsDsSalesShift

				strSql = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed]," &
						 " [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"

                Using cn As SqlConnection = New SqlConnection(modGlobals.g_strConnectionString)
					cn.Open()

                    Using cmd As SqlCommand = New SqlCommand(strSql, cn)
						cmd.CommandTimeout = 60

						Using da As SqlDataAdapter = New SqlDataAdapter(cmd)
							dsSalesShift = New clsDsSalesShift()
							da.Fill(dsSalesShift, "SalesShift")
						End Using
					End Using

					cn.Close()
				End Using

				Return dsSalesShift
			Catch ex As ThreadAbortException
				tro.Exception(ex)
				Throw
			Catch ex As Exception
				tro.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.GetDataSet: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
			End Try
		End Using
	End Function


	Friend Shared Function GetDataSetSort(Byval strOrderBy As String) As clsDsSalesShift

		Using tro As TraceObject = New TraceObject()
			Try
				Dim strSql As String
				Dim dsSalesShift As clsDsSalesShift

				If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
					Throw New ArgumentException("Invalid sort order: " & strOrderBy)
				End If

				strSql = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed]," &
						 " [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]" &
                         " ORDER BY " & strOrderBy

                Using cn As SqlConnection = New SqlConnection(modGlobals.g_strConnectionString)
					cn.Open()

                    Using cmd As SqlCommand = New SqlCommand(strSql, cn)
						cmd.CommandTimeout = 60

						Using da As SqlDataAdapter = New SqlDataAdapter(cmd)
							dsSalesShift = New clsDsSalesShift()
							da.Fill(dsSalesShift, "SalesShift")
						End Using
					End Using

					cn.Close()
				End Using

				Return dsSalesShift
			Catch ex As ThreadAbortException
				tro.Exception(ex)
				Throw
			Catch ex As Exception
				tro.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.GetDataSet: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	Friend Shared Function GetDataSet(Byval ParamArray aspParams() As SqlParameter) As clsDsSalesShift

		Using tro As TraceObject = New TraceObject()
			Try
				Dim strSql As String
				Dim strSqlParam As List(Of String)
				Dim sSqlParam As SqlParameter
				Dim dsSalesShift As clsDsSalesShift

				strSqlParam = New List(Of String)

				strSql = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed]," &
						 " [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"

				For Each sSqlParam In aspParams
					If Not sSqlParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sSqlParam.ParameterName)
					End If
					strSqlParam.Add("[" & sSqlParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & sSqlParam.ParameterName)
				Next

				If strSqlParam.Count > 0 Then
                    strSql &= " WHERE " & [String].Join(" AND ", strSqlParam.ToArray())
                End If

                Using cn As SqlConnection = New SqlConnection(modGlobals.g_strConnectionString)
					cn.Open()

                    Using cmd As SqlCommand = New SqlCommand(strSql, cn)
						cmd.CommandTimeout = 60

						cmd.Parameters.AddRange(aspParams)

						Using da As SqlDataAdapter = New SqlDataAdapter(cmd)
							dsSalesShift = New clsDsSalesShift()
							da.Fill(dsSalesShift, "SalesShift")
						End Using
					End Using

					cn.Close()
				End Using

				Return dsSalesShift
			Catch ex As ThreadAbortException
				tro.Exception(ex)
				Throw
			Catch ex As Exception
				tro.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.GetDataSet: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
			End Try
		End Using
	End Function


	Friend Shared Function GetDataSetSort(Byval strOrderBy As String, Byval ParamArray aspParams() As SqlParameter) As clsDsSalesShift

		Using tro As TraceObject = New TraceObject()
			Try
				Dim strSql As String
				Dim strSqlParam As List(Of String)
				Dim sSqlParam As SqlParameter
				Dim dsSalesShift As clsDsSalesShift

				If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
					Throw New ArgumentException("Invalid sort order: " & strOrderBy)
				End If

				strSqlParam = New List(Of String)

				strSql = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed]," &
						 " [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"

				For Each sSqlParam In aspParams
					If Not sSqlParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sSqlParam.ParameterName)
					End If
					strSqlParam.Add("[" & sSqlParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & sSqlParam.ParameterName)
				Next

				If strSqlParam.Count > 0 Then
					strSql &= " WHERE " & [String].Join(" AND ", strSqlParam.ToArray())
				End If

                strSql &= " ORDER BY " & strOrderBy

                Using cn As SqlConnection = New SqlConnection(modGlobals.g_strConnectionString)
					cn.Open()

                    Using cmd As SqlCommand = New SqlCommand(strSql, cn)
						cmd.CommandTimeout = 60

						cmd.Parameters.AddRange(aspParams)

						Using da As SqlDataAdapter = New SqlDataAdapter(cmd)
							dsSalesShift = New clsDsSalesShift()
							da.Fill(dsSalesShift, "SalesShift")
						End Using
					End Using

					cn.Close()
				End Using

				Return dsSalesShift
			Catch ex As ThreadAbortException
				tro.Exception(ex)
				Throw
			Catch ex As Exception
				tro.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.GetDataSet: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	Friend Shared Function GetDataSetLike(Byval ParamArray aspParams() As SqlParameter) As clsDsSalesShift

		Using tro As TraceObject = New TraceObject()
			Try
				Dim strSql As String
				Dim strSqlParam As List(Of String)
				Dim sSqlParam As SqlParameter
				Dim dsSalesShift As clsDsSalesShift

				strSqlParam = New List(Of String)

				strSql = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed]," &
						 " [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"

				For Each sSqlParam In aspParams
					If Not sSqlParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sSqlParam.ParameterName)
					End If
					If TypeOf sSqlParam.Value Is String Then
						strSqlParam.Add("[" & sSqlParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " LIKE " & sSqlParam.ParameterName)
					Else
						strSqlParam.Add("[" & sSqlParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & sSqlParam.ParameterName)
					End If
				Next

				If strSqlParam.Count > 0 Then
					strSql &= " WHERE " & [String].Join(" AND ", strSqlParam.ToArray())
				End If

                Using cn As SqlConnection = New SqlConnection(modGlobals.g_strConnectionString)
					cn.Open()

                    Using cmd As SqlCommand = New SqlCommand(strSql, cn)
						cmd.CommandTimeout = 60

						cmd.Parameters.AddRange(aspParams)

						Using da As SqlDataAdapter = New SqlDataAdapter(cmd)
							dsSalesShift = New clsDsSalesShift()
							da.Fill(dsSalesShift, "SalesShift")
						End Using
					End Using

					cn.Close()
				End Using

				Return dsSalesShift
			Catch ex As ThreadAbortException
				tro.Exception(ex)
				Throw
			Catch ex As Exception
				tro.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.GetDataSet: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	Friend Shared Function GetDataSetLikeSort(Byval strOrderBy As String, Byval ParamArray aspParams() As SqlParameter) As clsDsSalesShift

		Using tro As TraceObject = New TraceObject()
			Try
				Dim strSql As String
				Dim strSqlParam As List(Of String)
				Dim sSqlParam As SqlParameter
				Dim dsSalesShift As clsDsSalesShift

				If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
					Throw New ArgumentException("Invalid sort order: " & strOrderBy)
				End If

				strSqlParam = New List(Of String)

				strSql = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed]," &
						 " [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"

				For Each sSqlParam In aspParams
					If Not sSqlParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sSqlParam.ParameterName)
					End If
					If TypeOf sSqlParam.Value Is String Then
						strSqlParam.Add("[" & sSqlParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " LIKE " & sSqlParam.ParameterName)
					Else
						strSqlParam.Add("[" & sSqlParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & sSqlParam.ParameterName)
					End If
				Next

				If strSqlParam.Count > 0 Then
					strSql &= " WHERE " & [String].Join(" AND ", strSqlParam.ToArray())
				End If

                strSql &= " ORDER BY " & strOrderBy

                Using cn As SqlConnection = New SqlConnection(modGlobals.g_strConnectionString)
					cn.Open()

                    Using cmd As SqlCommand = New SqlCommand(strSql, cn)
						cmd.CommandTimeout = 60

						cmd.Parameters.AddRange(aspParams)

						Using da As SqlDataAdapter = New SqlDataAdapter(cmd)
							dsSalesShift = New clsDsSalesShift()
							da.Fill(dsSalesShift, "SalesShift")
						End Using
					End Using

					cn.Close()
				End Using

				Return dsSalesShift
			Catch ex As ThreadAbortException
				tro.Exception(ex)
				Throw
			Catch ex As Exception
				tro.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.GetDataSet: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	Friend Shared Function GetDataSet(Byval lngfldSalesShiftID As Long) As clsDsSalesShift

		Using tro As TraceObject = New TraceObject()
			Try
				Dim strSql As String
				Dim dsSalesShift As clsDsSalesShift

				strSql = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed]," &
						 " [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]" &
						 " WHERE [fldSalesShiftID] = @fldSalesShiftID"

                Using cn As SqlConnection = New SqlConnection(modGlobals.g_strConnectionString)
					cn.Open()

                    Using cmd As SqlCommand = New SqlCommand(strSql, cn)
						cmd.CommandTimeout = 60

						cmd.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)

						Using da As SqlDataAdapter = New SqlDataAdapter(cmd)
							dsSalesShift = New clsDsSalesShift()
							da.Fill(dsSalesShift, "SalesShift")
						End Using
					End Using

					cn.Close()
				End Using

				Return dsSalesShift
			Catch ex As ThreadAbortException
				tro.Exception(ex)
				Throw
			Catch ex As Exception
				tro.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.GetDataSet: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
			End Try
		End Using
	End Function


	Friend Shared Function GetDataSetSort(Byval strOrderBy As String, Byval lngfldSalesShiftID As Long) As clsDsSalesShift

		Using tro As TraceObject = New TraceObject()
			Try
				Dim strSql As String
				Dim dsSalesShift As clsDsSalesShift

				If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
					Throw New ArgumentException("Invalid sort order: " & strOrderBy)
				End If

				strSql = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed]," &
						 " [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]" &
						 " WHERE [fldSalesShiftID] = @fldSalesShiftID ORDER BY " & strOrderBy

                Using cn As SqlConnection = New SqlConnection(modGlobals.g_strConnectionString)
					cn.Open()

                    Using cmd As SqlCommand = New SqlCommand(strSql, cn)
						cmd.CommandTimeout = 60

						cmd.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)

						Using da As SqlDataAdapter = New SqlDataAdapter(cmd)
							dsSalesShift = New clsDsSalesShift()
							da.Fill(dsSalesShift, "SalesShift")
						End Using
					End Using

					cn.Close()
				End Using

				Return dsSalesShift
			Catch ex As ThreadAbortException
				tro.Exception(ex)
				Throw
			Catch ex As Exception
				tro.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.GetDataSet: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	Friend Shared Function GetRecord(Byval lngfldSalesShiftID As Long) As clsDsSalesShift

		Using tro As TraceObject = New TraceObject()
			Try
				Dim strSql As String
				Dim dsSalesShift As clsDsSalesShift

				strSql = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed]," &
						 " [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]" &
						 " WHERE [fldSalesShiftID] = @fldSalesShiftID"

                Using cn As SqlConnection = New SqlConnection(modGlobals.g_strConnectionString)
					cn.Open()

                    Using cmd As SqlCommand = New SqlCommand(strSql, cn)
						cmd.CommandTimeout = 60

						cmd.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)

						Using da As SqlDataAdapter = New SqlDataAdapter(cmd)
							dsSalesShift = New clsDsSalesShift()
							da.Fill(dsSalesShift, "SalesShift")
						End Using
					End Using

					cn.Close()
				End Using

				Return dsSalesShift
			Catch ex As ThreadAbortException
				tro.Exception(ex)
				Throw
			Catch ex As Exception
				tro.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.GetRecord: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	Friend Shared Function GetRecord(Byval ParamArray aspParams() As SqlParameter) As clsDsSalesShift

		Using tro As TraceObject = New TraceObject()
			Try
				Dim strSql As String
				Dim strSqlParam As List(Of String)
				Dim sSqlParam As SqlParameter
				Dim dsSalesShift As clsDsSalesShift

				strSqlParam = New List(Of String)

				strSql = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed]," &
						 " [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"

				For Each sSqlParam In aspParams
					If Not sSqlParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sSqlParam.ParameterName)
					End If
					strSqlParam.Add("[" & sSqlParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & sSqlParam.ParameterName)
				Next

				If strSqlParam.Count > 0 Then
                    strSql &= " WHERE " & [String].Join(" AND ", strSqlParam.ToArray())
                End If

                Using cn As SqlConnection = New SqlConnection(modGlobals.g_strConnectionString)
					cn.Open()

                    Using cmd As SqlCommand = New SqlCommand(strSql, cn)
						cmd.CommandTimeout = 60

						cmd.Parameters.AddRange(aspParams)

						Using da As SqlDataAdapter = New SqlDataAdapter(cmd)
							dsSalesShift = New clsDsSalesShift()
							da.Fill(dsSalesShift, "SalesShift")
						End Using
					End Using

					cn.Close()
				End Using

				Return dsSalesShift
			Catch ex As ThreadAbortException
				tro.Exception(ex)
				Throw
			Catch ex As Exception
				tro.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.GetRecord: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	#End Region
End Class
