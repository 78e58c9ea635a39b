' Reads rows of the PosPriceBreakQuantity table into typed rows, tables and data sets, always
' selecting the same five columns on the connection and transaction the caller passes in. Each
' shared function builds its SELECT text and may add a WHERE clause. That clause comes either from
' the ID or from parameter names, using equality, or LIKE for string values in the Like variants.
' An ORDER BY list is appended only after CheckedOrderByPriceBreakQuantity has accepted it. The
' command runs through a SqlDataAdapter with a 60 second timeout, and the filled result goes back
' to the caller, who owns it. Any failure other than a thread abort is handed to a TraceObject and
' rethrown as an ApplicationException wrapping the original.
Option Explicit On
Option Strict On

Imports Valtatia.Logging.Performance
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosPriceBreakQuantity

#Region " ADO.NET Table Data Access - Generated Code " ' Do not modify this section

    ''' <summary>
    ''' Only letters, digits, underscores, square brackets, whitespace, commas and dots may pass, so
    ''' "[BreakQuantity] DESC, PriceBreakID" is accepted while anything containing a quote,
    ''' semicolon, parenthesis or dash is rejected; Nothing, an empty string or a clause of only
    ''' whitespace is rejected as well.
    ''' </summary>
    Private Shared Function CheckedOrderByPriceBreakQuantity(strOrderBy As String) As String
        ' Nothing becomes an empty string here, so the length check and the message below never
        ' meet a null reference.
        Dim strValue As String = If(strOrderBy, "")
        ' The blank check comes first, and OrElse then skips the pattern match for blank input;
        ' the pattern is matched against the untrimmed text, so any spaces the pattern allows
        ' reach the SQL as they are.
        If strValue.Trim().Length = 0 OrElse Not Regex.IsMatch(strValue, g_strOrderByListPattern) Then
            ' Callers build this into their command text inside their own Try, so this exception
            ' is caught there and wrapped once more in their ApplicationException.
            Throw New ApplicationException("Invalid ORDER BY clause: " & strValue)
        End If
        ' The text is returned unchanged, not trimmed, and callers splice it straight after "
        ' ORDER BY ".
        Return strValue
    End Function

    ''' <summary>
    ''' Returns the first row matching every parameter, or Nothing when none match. A String value
    ''' is compared with LIKE, so the caller puts any % or _ wildcards into the value itself; any
    ''' other value, including DBNull, is compared with =.
    ''' </summary>
    Friend Shared Function GetDataRowLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDrPosPriceBreakQuantity
        ' The trace object spans the whole call and is disposed only after the return value has
        ' been set.
        Using tbo As New TraceObject()
            Dim drReturn As clsDrPosPriceBreakQuantity = Nothing
            ' Everything from building the text to filling the table sits inside Try, so a bad
            ' parameter name and a failing query both end up in the catches below.
            Try
                ' build query [SELECT] statement
                Dim strCommandText As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

                ' One condition per parameter, kept in the order the parameters were passed.
                Dim asColNames As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    ' The parameter name doubles as the column name, so the leading @ is required
                    ' before it can be stripped below.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        ' Trim removes @ from both ends of the name, so "@BreakQuantity" with a
                        ' String value gives "[BreakQuantity] LIKE @BreakQuantity"; the column
                        ' name is bracketed but otherwise taken from the name unchanged.
                        asColNames.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        asColNames.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' With no parameters no WHERE is added and the first row of the whole table comes
                ' back. With a Guid @PriceBreakID and a Boolean @Active the text ends in "WHERE
                ' [PriceBreakID] = @PriceBreakID AND [Active] = @Active".
                If asColNames.Count > 0 Then
                    strCommandText &= " WHERE " & Join(asColNames.ToArray(), " AND ")
                End If

                ' Passing the caller's transaction lets the read take part in it; SqlCommand
                ' refuses to run on a connection with a pending local transaction unless that
                ' transaction is assigned.
                Using cmCommand As New SqlCommand(strCommandText, scConnection, stTransaction)
                    ' Sixty seconds, twice the SqlCommand default of thirty.
                    cmCommand.CommandTimeout = 60
                    ' The caller's SqlParameter objects themselves join this command's collection,
                    ' and a SqlParameter cannot be added to another collection while it belongs to
                    ' one.
                    cmCommand.Parameters.AddRange(aspParams)
                    Using adData As New SqlDataAdapter(cmCommand)
                        Using dtData As New clsDtPosPriceBreakQuantity()
                            ' Fill opens the connection if it is closed and closes it again
                            ' afterwards, and leaves an already open connection open.
                            adData.Fill(dtData)
                            If dtData.Rows.Count > 0 Then
                                ' Rows past the first are dropped, and the row is taken from the
                                ' typed table before that table's Using block ends.
                                drReturn = CType(dtData.Rows(0), clsDrPosPriceBreakQuantity)
                            End If
                        End Using
                    End Using
                End Using
            Catch axThreadAbort As System.Threading.ThreadAbortException
                ' This catch must stay ahead of the general one so a thread abort is rethrown as
                ' itself rather than wrapped in an ApplicationException.
                tbo.Exception(axThreadAbort)
                Throw
            Catch xx As Exception
                tbo.Exception(xx)
                ' The original exception is kept as InnerException and its message is repeated in
                ' the new message text.
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataRow: Error retrieving data from table ""PosPriceBreakQuantity"": " & xx.Message, xx)
            End Try
            ' Reached only on success, since both catches rethrow; Nothing here means no row
            ' matched.
            Return drReturn
        End Using
    End Function

	''' <summary>
	''' Looks up a row by its PriceBreakQuantityID and returns Nothing when no row has that ID; if
	''' several rows share the ID, only the first is returned.
	''' </summary>
	Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction, guidPriceBreakQuantityID As Guid) As clsDrPosPriceBreakQuantity
		Using tbo As New TraceObject()
			Dim drReturn As clsDrPosPriceBreakQuantity = Nothing
			Try
                ' build query [SELECT] statement
                Const strCommandText As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity] WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"

				Using cmCommand As New SqlCommand(strCommandText, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					' AddWithValue infers the parameter type from the Guid, so the ID is sent as a
					' uniqueidentifier value rather than spliced into the text.
					cmCommand.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)
					Using adData As New SqlDataAdapter(cmCommand)
						Using dtData As New clsDtPosPriceBreakQuantity()
							adData.Fill(dtData)
							If dtData.Rows.Count > 0 Then
								drReturn = CType(dtData.Rows(0), clsDrPosPriceBreakQuantity)
							End If
						End Using
					End Using
				End Using
			Catch axThreadAbort As System.Threading.ThreadAbortException
				tbo.Exception(axThreadAbort)
				Throw
			Catch xx As Exception
				tbo.Exception(xx)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataRow: Error retrieving data from table ""PosPriceBreakQuantity"": " & xx.Message, xx)
			End Try
			Return drReturn
		End Using
	End Function

	''' <summary>
	''' Returns every row of the table, unfiltered and in whatever order the server produces them;
	''' an empty table yields an empty typed table, not Nothing.
	''' </summary>
	Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDtPosPriceBreakQuantity
		Using tbo As New TraceObject()
			' Declared without a value; it is set inside Try, and the Return below is only reached
			' when no exception escaped, so it is assigned by then.
			Dim dtReturn As clsDtPosPriceBreakQuantity
			Try
                ' build query [SELECT] statement
                Const strCommandText As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

				Using cmCommand As New SqlCommand(strCommandText, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					Using adData As New SqlDataAdapter(cmCommand)
						' Created outside any Using because the filled table is handed back and
						' belongs to the caller.
						dtReturn = New clsDtPosPriceBreakQuantity()
						adData.Fill(dtReturn)
					End Using
				End Using
			Catch axThreadAbort As System.Threading.ThreadAbortException
				tbo.Exception(axThreadAbort)
				Throw
			Catch xx As Exception
				tbo.Exception(xx)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataTable: Error retrieving data from table ""PosPriceBreakQuantity"": " & xx.Message, xx)
			End Try
			Return dtReturn
		End Using
	End Function

	''' <summary>
	''' Same unfiltered read as GetDataTable, but sorted by a caller-supplied ORDER BY list that
	''' must first pass CheckedOrderByPriceBreakQuantity.
	''' </summary>
	Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDtPosPriceBreakQuantity
		Using tbo As New TraceObject()
			Dim dtReturn As clsDtPosPriceBreakQuantity
			Try
                ' build query [SELECT] statement
                Dim strCommandText As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"
                ' The list is checked before the command exists, so a rejected clause never
                ' reaches the server; it is spliced in as text because column names cannot be
                ' passed as SQL parameters.
                strCommandText &= " ORDER BY " & CheckedOrderByPriceBreakQuantity(strOrderBy)

				Using cmCommand As New SqlCommand(strCommandText, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					Using adData As New SqlDataAdapter(cmCommand)
						dtReturn = New clsDtPosPriceBreakQuantity()
						adData.Fill(dtReturn)
					End Using
				End Using
			Catch axThreadAbort As System.Threading.ThreadAbortException
				tbo.Exception(axThreadAbort)
				Throw
			Catch xx As Exception
				tbo.Exception(xx)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataTable: Error retrieving data from table ""PosPriceBreakQuantity"": " & xx.Message, xx)
			End Try
			Return dtReturn
		End Using
	End Function


	''' <summary>
	''' Filters by equality on every parameter, joined with AND; unlike the Like variants, a String
	''' value is also compared with =.
	''' </summary>
	Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtPosPriceBreakQuantity
		Using tbo As New TraceObject()
			Dim dtReturn As clsDtPosPriceBreakQuantity
			Try
                ' build query [SELECT] statement
                Dim strCommandText As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

                Dim asColNames As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' A parameter named "@PriceBreakID" yields "[PriceBreakID] = @PriceBreakID";
                    ' the column it names must exist, or the server rejects the query and the
                    ' error surfaces as the wrapped ApplicationException.
                    asColNames.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                ' No parameters means no WHERE, so the call returns the whole table, as the
                ' two-argument overload does.
                If asColNames.Count > 0 Then
                    strCommandText &= " WHERE " & Join(asColNames.ToArray(), " AND ")
                End If

                Using cmCommand As New SqlCommand(strCommandText, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    ' Every name placed in the text has a matching parameter here, because both
                    ' come from the same array.
                    cmCommand.Parameters.AddRange(aspParams)
                    Using adData As New SqlDataAdapter(cmCommand)
                        dtReturn = New clsDtPosPriceBreakQuantity()
                        adData.Fill(dtReturn)
                    End Using
                End Using
            Catch axThreadAbort As System.Threading.ThreadAbortException
				tbo.Exception(axThreadAbort)
				Throw
			Catch xx As Exception
				tbo.Exception(xx)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataTable: Error retrieving data from table ""PosPriceBreakQuantity"": " & xx.Message, xx)
			End Try
			Return dtReturn
		End Using
	End Function

	''' <summary>
	''' Equality filter as in the ParamArray GetDataTable, followed by a checked ORDER BY list.
	''' </summary>
	Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, _
      ParamArray aspParams() As SqlParameter) As clsDtPosPriceBreakQuantity
		Using tbo As New TraceObject()
			Dim dtReturn As clsDtPosPriceBreakQuantity
			Try
                ' build query [SELECT] statement
                Dim strCommandText As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

                Dim asColNames As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    asColNames.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If asColNames.Count > 0 Then
                    strCommandText &= " WHERE " & Join(asColNames.ToArray(), " AND ")
                End If

                ' SQL requires ORDER BY after WHERE, so it is appended last; parameter names are
                ' validated in the loop above before the sort list is checked, so a bad name is
                ' reported first.
                strCommandText &= " ORDER BY " & CheckedOrderByPriceBreakQuantity(strOrderBy)

                Using cmCommand As New SqlCommand(strCommandText, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using adData As New SqlDataAdapter(cmCommand)
                        dtReturn = New clsDtPosPriceBreakQuantity()
                        adData.Fill(dtReturn)
                    End Using
                End Using
            Catch axThreadAbort As System.Threading.ThreadAbortException
				tbo.Exception(axThreadAbort)
				Throw
			Catch xx As Exception
				tbo.Exception(xx)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataTable: Error retrieving data from table ""PosPriceBreakQuantity"": " & xx.Message, xx)
			End Try
			Return dtReturn
		End Using
    End Function

    ''' <summary>
    ''' Returns all rows matching every parameter, using LIKE for String values and = for the rest;
    ''' with no parameters the whole table comes back.
    ''' </summary>
    Friend Shared Function GetDataTableLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtPosPriceBreakQuantity
        Using tbo As New TraceObject()
            Dim dtReturn As clsDtPosPriceBreakQuantity
            Try
                ' build query [SELECT] statement
                Dim strCommandText As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

                Dim asColNames As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The choice rests on the runtime type of Value: a DBNull or Nothing value is
                    ' not a String, so it falls to the = branch, and a Guid such as @PriceBreakID
                    ' gets = even in this variant.
                    If TypeOf spParam.Value Is String Then
                        asColNames.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        asColNames.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If asColNames.Count > 0 Then
                    strCommandText &= " WHERE " & Join(asColNames.ToArray(), " AND ")
                End If

                Using cmCommand As New SqlCommand(strCommandText, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using adData As New SqlDataAdapter(cmCommand)
                        dtReturn = New clsDtPosPriceBreakQuantity()
                        adData.Fill(dtReturn)
                    End Using
                End Using
            Catch axThreadAbort As System.Threading.ThreadAbortException
                tbo.Exception(axThreadAbort)
                Throw
            Catch xx As Exception
                tbo.Exception(xx)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataTable: Error retrieving data from table ""PosPriceBreakQuantity"": " & xx.Message, xx)
            End Try
            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Like-filtered read as in GetDataTableLike, with a checked ORDER BY list appended after the
    ''' WHERE clause.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtPosPriceBreakQuantity
        Using tbo As New TraceObject()
            Dim dtReturn As clsDtPosPriceBreakQuantity
            Try
                ' build query [SELECT] statement
                Dim strCommandText As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

                Dim asColNames As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        asColNames.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        asColNames.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If asColNames.Count > 0 Then
                    strCommandText &= " WHERE " & Join(asColNames.ToArray(), " AND ")
                End If

                ' Unlike the filter values, which travel as parameters, the sort list is spliced
                ' into the text, so it goes through the pattern check first.
                strCommandText &= " ORDER BY " & CheckedOrderByPriceBreakQuantity(strOrderBy)

                Using cmCommand As New SqlCommand(strCommandText, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using adData As New SqlDataAdapter(cmCommand)
                        dtReturn = New clsDtPosPriceBreakQuantity()
                        adData.Fill(dtReturn)
                    End Using
                End Using
            Catch axThreadAbort As System.Threading.ThreadAbortException
                tbo.Exception(axThreadAbort)
                Throw
            Catch xx As Exception
                tbo.Exception(xx)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataTable: Error retrieving data from table ""PosPriceBreakQuantity"": " & xx.Message, xx)
            End Try
            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Returns the rows with the given ID in a typed table instead of a single row; the table is
    ''' empty, not Nothing, when the ID is absent.
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction, guidPriceBreakQuantityID As Guid) As clsDtPosPriceBreakQuantity
		Using tbo As New TraceObject()
			Dim dtReturn As clsDtPosPriceBreakQuantity
			Try
                ' build query [SELECT] statement
                Const strCommandText As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity] WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"

				Using cmCommand As New SqlCommand(strCommandText, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)
					Using adData As New SqlDataAdapter(cmCommand)
						dtReturn = New clsDtPosPriceBreakQuantity()
						adData.Fill(dtReturn)
					End Using
				End Using
			Catch axThreadAbort As System.Threading.ThreadAbortException
				tbo.Exception(axThreadAbort)
				Throw
			Catch xx As Exception
				tbo.Exception(xx)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataTable: Error retrieving data from table ""PosPriceBreakQuantity"": " & xx.Message, xx)
			End Try
			Return dtReturn
		End Using
	End Function

	''' <summary>
	''' ID lookup as above plus a checked ORDER BY list, which only changes the result when several
	''' rows share the ID.
	''' </summary>
	Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, guidPriceBreakQuantityID As Guid) As clsDtPosPriceBreakQuantity
		Using tbo As New TraceObject()
			Dim dtReturn As clsDtPosPriceBreakQuantity
			Try
                ' build query [SELECT] statement
                Dim strCommandText As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity] WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID ORDER BY " & CheckedOrderByPriceBreakQuantity(strOrderBy)

				Using cmCommand As New SqlCommand(strCommandText, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)
					Using adData As New SqlDataAdapter(cmCommand)
						dtReturn = New clsDtPosPriceBreakQuantity()
						adData.Fill(dtReturn)
					End Using
				End Using
			Catch axThreadAbort As System.Threading.ThreadAbortException
				tbo.Exception(axThreadAbort)
				Throw
			Catch xx As Exception
				tbo.Exception(xx)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataTable: Error retrieving data from table ""PosPriceBreakQuantity"": " & xx.Message, xx)
			End Try
			Return dtReturn
		End Using
	End Function

	''' <summary>
	''' Loads the whole table into a new typed data set rather than a bare table.
	''' </summary>
	Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsPosPriceBreakQuantity
		Using tbo As New TraceObject()
			Dim dsReturn As clsDsPosPriceBreakQuantity
			Try
                ' build query [SELECT] statement
                Const strCommandText As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

				Using cmCommand As New SqlCommand(strCommandText, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					Using adData As New SqlDataAdapter(cmCommand)
						dsReturn = New clsDsPosPriceBreakQuantity()
                        ' The source table name decides which DataTable of the data set receives
                        ' the rows: one already defined as "PosPriceBreakQuantity" is filled,
                        ' otherwise the adapter adds a table with that name.
                        adData.Fill(dsReturn, "PosPriceBreakQuantity")
					End Using
				End Using
			Catch axThreadAbort As System.Threading.ThreadAbortException
				tbo.Exception(axThreadAbort)
				Throw
			Catch xx As Exception
				tbo.Exception(xx)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataSet: Error retrieving data from table ""PosPriceBreakQuantity"": " & xx.Message, xx)
			End Try
			Return dsReturn
		End Using
	End Function

	''' <summary>
	''' Whole-table data set read, sorted by a checked ORDER BY list.
	''' </summary>
	Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsPosPriceBreakQuantity
		Using tbo As New TraceObject()
			Dim dsReturn As clsDsPosPriceBreakQuantity
			Try
                ' build query [SELECT] statement
                Dim strCommandText As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"
                strCommandText &= " ORDER BY " & CheckedOrderByPriceBreakQuantity(strOrderBy)

				Using cmCommand As New SqlCommand(strCommandText, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					Using adData As New SqlDataAdapter(cmCommand)
						dsReturn = New clsDsPosPriceBreakQuantity()
                        adData.Fill(dsReturn, "PosPriceBreakQuantity")
					End Using
				End Using
			Catch axThreadAbort As System.Threading.ThreadAbortException
				tbo.Exception(axThreadAbort)
				Throw
			Catch xx As Exception
				tbo.Exception(xx)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataSet: Error retrieving data from table ""PosPriceBreakQuantity"": " & xx.Message, xx)
			End Try
			Return dsReturn
		End Using
	End Function


	''' <summary>
	''' Data set read filtered by equality on every parameter, String values included, as in the
	''' ParamArray GetDataTable.
	''' </summary>
	Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsPosPriceBreakQuantity
		Using tbo As New TraceObject()
			Dim dsReturn As clsDsPosPriceBreakQuantity
			Try
                ' build query [SELECT] statement
                Dim strCommandText As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

                Dim asColNames As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Builds the same condition as the table overloads, so one set of parameters
                    ' selects the same rows whether a table or a data set is requested.
                    asColNames.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If asColNames.Count > 0 Then
                    strCommandText &= " WHERE " & Join(asColNames.ToArray(), " AND ")
                End If

                Using cmCommand As New SqlCommand(strCommandText, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using adData As New SqlDataAdapter(cmCommand)
                        dsReturn = New clsDsPosPriceBreakQuantity()
                        ' Each call creates a fresh data set, so rows from earlier calls are never
                        ' merged into it.
                        adData.Fill(dsReturn, "PosPriceBreakQuantity")
                    End Using
                End Using
            Catch axThreadAbort As System.Threading.ThreadAbortException
				tbo.Exception(axThreadAbort)
				Throw
			Catch xx As Exception
				tbo.Exception(xx)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataSet: Error retrieving data from table ""PosPriceBreakQuantity"": " & xx.Message, xx)
			End Try
			Return dsReturn
		End Using
	End Function

#End Region ' ado.net - table level methods

End Class
