' Reads rows of the PosPrinter table through a caller-supplied connection and transaction, and
' returns a single typed row, a typed table or a typed dataset. Every method builds the same
' nine-column SELECT. It may add a WHERE clause, made either from the caller's SqlParameters
' (matched by name, with = or, in the Like variants, LIKE for string values) or from a
' PosPrinterID. It may also add an ORDER BY whose text first passes CheckedPosPrinterOrderBy. Each
' call runs its query with a 60-second timeout through its own SqlDataAdapter inside a TraceObject
' scope, rethrows thread aborts unchanged and wraps all other failures in an ApplicationException.
Option Explicit On
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosPrinter

#Region "Retrieve methods"

	''' <summary>
	''' Returns the first PosPrinter row that matches all given parameters, or Nothing when none
	''' match. String-valued parameters compare with LIKE and the rest with =, and with no
	''' parameters the first row of the whole table comes back. No ORDER BY is added, so which row
	''' counts as first among several matches is up to SQL Server.
	''' </summary>
	Friend Shared Function GetDataRowLike( _
		  ByVal scConnection As SqlConnection _
		 ,ByVal stTransaction As SqlTransaction _
		 ,ByVal ParamArray aspParams() As SqlParameter _
		 ) As clsDrPosPrinter

		' The TraceObject lives for the whole call and is disposed on every exit path, including
		' the rethrows below.
		Using tObject As New TraceObject
			' Stays Nothing unless the query yields a row, which is how callers tell that nothing
			' matched.
			Dim drReturn As clsDrPosPrinter = Nothing

			Try
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim aList As New List(Of String)

				' The same column list appears in every method here and fixes the columns that
				' Fill maps by name into the typed table, so a column change must be made in all
				' of them.
				strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active]" _
					 & " FROM [PosPrinter]"

				' Each parameter's name, minus its '@', becomes the column name, so every
				' parameter must be named exactly after a PosPrinter column; e.g. @Name with value
				' "Ep%" and @Active with True give [Name] LIKE @Name AND [Active] = @Active.
				For Each aspParam In aspParams
					' A name without '@' is rejected before any SQL is built; the exception is
					' caught below and wrapped.
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					ElseIf TypeOf aspParam.Value Is String Then
						aList.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
					Else
						' Trim removes every leading and trailing '@', so "@@Active" also maps to
						' [Active].
						aList.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					End If
				Next

				' With an empty ParamArray the list stays empty and no WHERE is added, so the
				' whole table is read.
				If aList.Count > 0 Then
					' Create the WHERE clause
					strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
				End If

				' The transaction must be passed when the connection has an open local
				' transaction, because SqlClient refuses to execute a command on such a connection
				' without it.
				Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					' Sixty seconds, double the SqlCommand default of 30.
					cmdSelect.CommandTimeout = 60
					' The caller's own parameter objects go into this command, so the names
					' written into the WHERE text above resolve to exactly these values.
					cmdSelect.Parameters.AddRange(aspParams)

					Using daPosPrinter As New SqlDataAdapter(cmdSelect)
						Using dtPosPrinter As New clsDtPosPrinter()
							' Fill opens the connection if it is closed and closes it again
							' afterwards, leaving it in the state it was found in.
							daPosPrinter.Fill(dtPosPrinter)
							If dtPosPrinter.Rows.Count > 0 Then
								' The cast relies on clsDtPosPrinter producing clsDrPosPrinter
								' rows; any other row type raises InvalidCastException, which the
								' general catch wraps. Rows after the first are ignored.
								drReturn = DirectCast(dtPosPrinter.Rows(0), clsDrPosPrinter)
							End If
						End Using
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				' The abort is logged and then rethrown with Throw, so it reaches the caller as
				' itself. This clause must stay before the general one, which would otherwise
				' catch the abort and wrap it.
				tObject.Exception(ex)
				Throw

			Catch ex As Exception
				tObject.Exception(ex)
				' Wrapping keeps the original as InnerException and prefixes its message; e.g. a
				' bad parameter name yields a message that begins with this method label, followed
				' by "Parameter name missing leading '@'".
				Throw New ApplicationException("clsDbPosPrinter.GetDataRow: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

			End Try

			' Reached only when no exception escaped, since every catch rethrows.
			Return drReturn
		End Using
	End Function

	''' <summary>
	''' Looks up one printer by its key; an unknown Guid returns Nothing rather than throwing.
	''' </summary>
	Friend Shared Function GetDataRow( _
		  ByVal scConnection As SqlConnection _
		 ,ByVal stTransaction As SqlTransaction _
		 ,ByVal guidPosPrinterID As System.Guid _
		 ) As clsDrPosPrinter

		Using tObject As New TraceObject
			Dim drReturn As clsDrPosPrinter = Nothing

			Try
				Dim strSQL As String

				strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active]" _
					 & " FROM [PosPrinter]" _
					 & " WHERE [PosPrinterID] = @PosPrinterID"

				Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60
					' AddWithValue infers the UniqueIdentifier type from the Guid, matching the
					' @PosPrinterID placeholder in the WHERE text.
					cmdSelect.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)

					Using daPosPrinter As New SqlDataAdapter(cmdSelect)
						Using dtPosPrinter As New clsDtPosPrinter()
							daPosPrinter.Fill(dtPosPrinter)
							' Zero rows leave drReturn as Nothing; otherwise only the first row is
							' taken.
							If dtPosPrinter.Rows.Count > 0 Then
								drReturn = DirectCast(dtPosPrinter.Rows(0), clsDrPosPrinter)
							End If
						End Using
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				tObject.Exception(ex)
				Throw

			Catch ex As Exception
				tObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPrinter.GetDataRow: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

			End Try

			Return drReturn
		End Using
	End Function

	''' <summary>
	''' Returns every PosPrinter row in a new typed table, in no guaranteed order; an empty table,
	''' not Nothing, signals that there are no rows.
	''' </summary>
	Friend Shared Function GetDataTable( _
		  ByVal scConnection As SqlConnection _
		 ,ByVal stTransaction As SqlTransaction _
		 ) As clsDtPosPrinter

		Using tObject As New TraceObject
			Dim dtReturn As clsDtPosPrinter

			Try
				Dim strSQL As String

				strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active]" _
					 & " FROM [PosPrinter]"

				Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60

					Using daPosPrinter As New SqlDataAdapter(cmdSelect)
						' The table is created inside the adapter scope but is not disposed here,
						' because it is handed to the caller.
						dtReturn = New clsDtPosPrinter()
						daPosPrinter.Fill(dtReturn)
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				tObject.Exception(ex)
				Throw

			Catch ex As Exception
				tObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPrinter.GetDataTable: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

			End Try

			Return dtReturn
		End Using
	End Function

	''' <summary>
	''' Works like the unfiltered read but orders the rows by the caller's text, which
	''' CheckedPosPrinterOrderBy validates, or replaces with (SELECT NULL) when empty.
	''' </summary>
	Friend Shared Function GetDataTableSort( _
		  ByVal strOrderBy As String _
		 ,ByVal scConnection As SqlConnection _
		 ,ByVal stTransaction As SqlTransaction _
		 ) As clsDtPosPrinter

		Using tObject As New TraceObject
			Dim dtReturn As clsDtPosPrinter

			Try
				Dim strSQL As String

				strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active]" _
					 & " FROM [PosPrinter]" _
					 & " ORDER BY " & CheckedPosPrinterOrderBy(strOrderBy)

				Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60

					Using daPosPrinter As New SqlDataAdapter(cmdSelect)
						dtReturn = New clsDtPosPrinter()
						daPosPrinter.Fill(dtReturn)
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				tObject.Exception(ex)
				Throw

			Catch ex As Exception
				tObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPrinter.GetDataTable: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

			End Try

			Return dtReturn
		End Using
	End Function

	Friend Shared Function GetDataTable( _
		  ByVal scConnection As SqlConnection _
		 ,ByVal stTransaction As SqlTransaction _
		 ,ByVal ParamArray aspParams() As SqlParameter _
		 ) As clsDtPosPrinter

		Using tObject As New TraceObject
			Dim dtReturn As clsDtPosPrinter

			Try
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim aList As New List(Of String)

				strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active]" _
					 & " FROM [PosPrinter]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						' Thrown inside the Try, so it is caught by the general handler and
						' reaches the caller wrapped in a second ApplicationException.
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					Else
						aList.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					End If
				Next

				If aList.Count > 0 Then
					' Create the WHERE clause
					strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
				End If

				Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60
					' AddRange places the caller's parameters into this command's collection,
					' where their names must match the placeholders joined above.
					cmdSelect.Parameters.AddRange(aspParams)

					Using daPosPrinter As New SqlDataAdapter(cmdSelect)
						dtReturn = New clsDtPosPrinter()
						daPosPrinter.Fill(dtReturn)
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				tObject.Exception(ex)
				Throw

			Catch ex As Exception
				tObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPrinter.GetDataTable: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

			End Try

			Return dtReturn
		End Using
	End Function

	''' <summary>
	''' Combines the equality filter with a checked sort; the WHERE text is built first and the
	''' ORDER BY appended after it, the order SQL requires.
	''' </summary>
	Friend Shared Function GetDataTableSort( _
		  ByVal strOrderBy As String _
		 ,ByVal scConnection As SqlConnection _
		 ,ByVal stTransaction As SqlTransaction _
		 ,ByVal ParamArray aspParams() As SqlParameter _
		 ) As clsDtPosPrinter

		Using tObject As New TraceObject
			Dim dtReturn As clsDtPosPrinter

			Try
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim aList As New List(Of String)

				strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active]" _
					 & " FROM [PosPrinter]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					Else
						aList.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					End If
				Next

				If aList.Count > 0 Then
					' Create the WHERE clause
					strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
				End If
				' With no parameters this gives a plain sorted read of the whole table.
				strSQL &= " ORDER BY " & CheckedPosPrinterOrderBy(strOrderBy)

				Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddRange(aspParams)

					Using daPosPrinter As New SqlDataAdapter(cmdSelect)
						dtReturn = New clsDtPosPrinter()
						daPosPrinter.Fill(dtReturn)
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				tObject.Exception(ex)
				Throw

			Catch ex As Exception
				tObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPrinter.GetDataTable: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

			End Try

			Return dtReturn
		End Using
	End Function

	''' <summary>
	''' Same filtering rules as GetDataRowLike, but every matching row is returned in a new typed
	''' table instead of only the first.
	''' </summary>
	Friend Shared Function GetDataTableLike( _
		  ByVal scConnection As SqlConnection _
		 ,ByVal stTransaction As SqlTransaction _
		 ,ByVal ParamArray aspParams() As SqlParameter _
		 ) As clsDtPosPrinter

		Using tObject As New TraceObject
			Dim dtReturn As clsDtPosPrinter

			Try
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim aList As New List(Of String)

				strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active]" _
					 & " FROM [PosPrinter]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					ElseIf TypeOf aspParam.Value Is String Then
						' e.g. @ReceiptName with value "%Bar%" becomes [ReceiptName] LIKE
						' @ReceiptName and matches any receipt name containing that text.
						aList.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
					Else
						aList.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					End If
				Next

				If aList.Count > 0 Then
					' Create the WHERE clause
					strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
				End If

				Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddRange(aspParams)

					Using daPosPrinter As New SqlDataAdapter(cmdSelect)
						dtReturn = New clsDtPosPrinter()
						daPosPrinter.Fill(dtReturn)
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				tObject.Exception(ex)
				Throw

			Catch ex As Exception
				tObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPrinter.GetDataTable: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

			End Try

			Return dtReturn
		End Using
	End Function

	Friend Shared Function GetDataTableLikeSort( _
		  ByVal strOrderBy As String _
		 ,ByVal scConnection As SqlConnection _
		 ,ByVal stTransaction As SqlTransaction _
		 ,ByVal ParamArray aspParams() As SqlParameter _
		 ) As clsDtPosPrinter

		Using tObject As New TraceObject
			Dim dtReturn As clsDtPosPrinter

			Try
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim aList As New List(Of String)

				strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active]" _
					 & " FROM [PosPrinter]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					ElseIf TypeOf aspParam.Value Is String Then
						aList.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
					Else
						aList.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					End If
				Next

				If aList.Count > 0 Then
					' Create the WHERE clause
					strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
				End If
				' Invalid sort text throws here, after the WHERE text is built but before any
				' command exists.
				strSQL &= " ORDER BY " & CheckedPosPrinterOrderBy(strOrderBy)

				Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddRange(aspParams)

					Using daPosPrinter As New SqlDataAdapter(cmdSelect)
						dtReturn = New clsDtPosPrinter()
						daPosPrinter.Fill(dtReturn)
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				tObject.Exception(ex)
				Throw

			Catch ex As Exception
				tObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPrinter.GetDataTable: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

			End Try

			Return dtReturn
		End Using
	End Function

	''' <summary>
	''' Returns the matching printer as a table rather than a row, so an unknown Guid gives an empty
	''' table instead of Nothing.
	''' </summary>
	Friend Shared Function GetDataTable( _
		  ByVal scConnection As SqlConnection _
		 ,ByVal stTransaction As SqlTransaction _
		 ,ByVal guidPosPrinterID As System.Guid _
		 ) As clsDtPosPrinter

		Using tObject As New TraceObject
			Dim dtReturn As clsDtPosPrinter

			Try
				Dim strSQL As String

				strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active]" _
					 & " FROM [PosPrinter]" _
					 & " WHERE [PosPrinterID] = @PosPrinterID"

				Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)

					Using daPosPrinter As New SqlDataAdapter(cmdSelect)
						dtReturn = New clsDtPosPrinter()
						daPosPrinter.Fill(dtReturn)
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				tObject.Exception(ex)
				Throw

			Catch ex As Exception
				tObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPrinter.GetDataTable: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

			End Try

			Return dtReturn
		End Using
	End Function

	''' <summary>
	''' Key lookup with a sort appended. Because the WHERE fixes a single PosPrinterID, the order
	''' only matters if several rows share that ID.
	''' </summary>
	Friend Shared Function GetDataTableSort( _
		  ByVal strOrderBy As String _
		 ,ByVal scConnection As SqlConnection _
		 ,ByVal stTransaction As SqlTransaction _
		 ,ByVal guidPosPrinterID As System.Guid _
		 ) As clsDtPosPrinter

		Using tObject As New TraceObject
			Dim dtReturn As clsDtPosPrinter

			Try
				Dim strSQL As String

				' The WHERE and ORDER BY are joined in one expression here, so the sort check runs
				' before the command is created.
				strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active]" _
					 & " FROM [PosPrinter]" _
					 & " WHERE [PosPrinterID] = @PosPrinterID" _
					 & " ORDER BY " & CheckedPosPrinterOrderBy(strOrderBy)

				Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)

					Using daPosPrinter As New SqlDataAdapter(cmdSelect)
						dtReturn = New clsDtPosPrinter()
						daPosPrinter.Fill(dtReturn)
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				tObject.Exception(ex)
				Throw

			Catch ex As Exception
				tObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPrinter.GetDataTable: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

			End Try

			Return dtReturn
		End Using
	End Function
	''' <summary>
	''' Fills a new typed dataset with every PosPrinter row.
	''' </summary>
	Friend Shared Function GetDataSet( _
		  ByVal scConnection As SqlConnection _
		 ,ByVal stTransaction As SqlTransaction _
		 ) As clsDsPosPrinter

		Using tObject As New TraceObject
			Dim dsReturn As clsDsPosPrinter

			Try
				Dim strSQL As String

				strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active]" _
					 & " FROM [PosPrinter]"

				Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60

					Using daPosPrinter As New SqlDataAdapter(cmdSelect)
						dsReturn = New clsDsPosPrinter()
						' Fill writes into the dataset table named "PosPrinter" and creates it if
						' the dataset holds no table with that name, so the typed dataset's table
						' must carry this exact name to receive the rows.
						daPosPrinter.Fill(dsReturn, "PosPrinter")
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				tObject.Exception(ex)
				Throw

			Catch ex As Exception
				tObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPrinter.GetDataSet: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

			End Try

			Return dsReturn
		End Using
	End Function


	''' <summary>
	''' Full-table read into a typed dataset, ordered by the checked sort text.
	''' </summary>
	Friend Shared Function GetDataSetSort( _
		  ByVal strOrderBy As String _
		 ,ByVal scConnection As SqlConnection _
		 ,ByVal stTransaction As SqlTransaction _
		 ) As clsDsPosPrinter

		Using tObject As New TraceObject
			Dim dsReturn As clsDsPosPrinter

			Try
				Dim strSQL As String

				strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active]" _
					 & " FROM [PosPrinter]" _
					 & " ORDER BY " & CheckedPosPrinterOrderBy(strOrderBy)

				Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60

					Using daPosPrinter As New SqlDataAdapter(cmdSelect)
						dsReturn = New clsDsPosPrinter()
						' The same "PosPrinter" table name as in GetDataSet, so both methods fill
						' the same typed table.
						daPosPrinter.Fill(dsReturn, "PosPrinter")
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				tObject.Exception(ex)
				Throw

			Catch ex As Exception
				tObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPrinter.GetDataSet: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

			End Try

			Return dsReturn
		End Using
	End Function


	''' <summary>
	''' Equality-filtered read into a typed dataset; as in GetDataTable with parameters, string
	''' values use = rather than LIKE.
	''' </summary>
	Friend Shared Function GetDataSet( _
		  ByVal scConnection As SqlConnection _
		 ,ByVal stTransaction As SqlTransaction _
		 ,ByVal ParamArray aspParams() As SqlParameter _
		 ) As clsDsPosPrinter

		Using tObject As New TraceObject
			Dim dsReturn As clsDsPosPrinter

			Try
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim aList As New List(Of String)

				strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active]" _
					 & " FROM [PosPrinter]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					Else
						aList.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					End If
				Next

				If aList.Count > 0 Then
					' Create the WHERE clause
					strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
				End If

				Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60
					' The parameters must be added after the loop has accepted every name; a
					' rejected name throws before the command is built.
					cmdSelect.Parameters.AddRange(aspParams)

					Using daPosPrinter As New SqlDataAdapter(cmdSelect)
						dsReturn = New clsDsPosPrinter()
						daPosPrinter.Fill(dsReturn, "PosPrinter")
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				tObject.Exception(ex)
				Throw

			Catch ex As Exception
				tObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPrinter.GetDataSet: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

			End Try

			Return dsReturn
		End Using
	End Function


	Friend Shared Function GetDataSetSort( _
		  ByVal strOrderBy As String _
		 ,ByVal scConnection As SqlConnection _
		 ,ByVal stTransaction As SqlTransaction _
		 ,ByVal ParamArray aspParams() As SqlParameter _
		 ) As clsDsPosPrinter

		Using tObject As New TraceObject
			Dim dsReturn As clsDsPosPrinter

			Try
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim aList As New List(Of String)

				strSQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active]" _
					 & " FROM [PosPrinter]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					Else
						aList.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					End If
				Next

				If aList.Count > 0 Then
					' Create the WHERE clause
					strSQL &= " WHERE " & Join(aList.ToArray, " AND ")
				End If
				strSQL &= " ORDER BY " & CheckedPosPrinterOrderBy(strOrderBy)

				Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddRange(aspParams)

					Using daPosPrinter As New SqlDataAdapter(cmdSelect)
						dsReturn = New clsDsPosPrinter()
						' The rows arrive in the ORDER BY sequence within the dataset's
						' "PosPrinter" table.
						daPosPrinter.Fill(dsReturn, "PosPrinter")
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				tObject.Exception(ex)
				Throw

			Catch ex As Exception
				tObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPrinter.GetDataSet: Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

			End Try

			Return dsReturn
		End Using
	End Function

#End Region

	' Only column names, brackets, dots, commas, spaces and ASC/DESC may appear in a sort clause
	Private Shared Function CheckedPosPrinterOrderBy(ByVal strOrderBy As String) As String
		' Null or empty text gives (SELECT NULL), a sort in no set order.
		If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
		' The pattern allows a comma-separated list of column names, plain or bracketed, optionally dotted,
		' each optionally followed by ASC or DESC, so "[Name] DESC, Device" passes, while a quote,
		' semicolon, dash, parenthesis or any other word is rejected before any SQL is built.
		If Not String.IsNullOrEmpty(strOrderBy) AndAlso Not Regex.IsMatch(strOrderBy, "^\s*(\[[\w\s]+\]|\w+)(\.(\[[\w\s]+\]|\w+))*(\s+(ASC|DESC))?\s*(,\s*(\[[\w\s]+\]|\w+)(\.(\[[\w\s]+\]|\w+))*(\s+(ASC|DESC))?\s*)*$", RegexOptions.IgnoreCase) Then
			' e.g. "Name; DROP" fails on the semicolon. The calling method's general catch then
			' wraps this exception again with its own prefix.
			Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
		End If
		' Accepted text is returned unchanged. Column names are not checked against PosPrinter
		' here, so an unknown name passes this check and fails only when SQL Server runs the
		' query.
		Return strOrderBy
	End Function

End Class
