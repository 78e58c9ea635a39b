' Reads rows of the PosKitItem table from SQL Server into either a clsDtPosKitItem table or a
' clsDsPosKitItem set. Each getter builds one SELECT of the same thirteen columns. It may add a
' WHERE clause, built either from caller parameters or from a single PosKitItemID, and an ORDER BY
' passed through ValidatedOrderBy. Each then opens its own connection from g_strConnectionString,
' runs the query through a SqlDataAdapter with a 60-second timeout, and disposes everything before
' returning. Calls share nothing but that connection string, so they can be made in any order;
' failures are traced and, except thread aborts, rewrapped in ApplicationException.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosKitItem
#Region "GETTERS"

	''' <summary>
	''' Returns the sort expression unchanged when it passes. Nothing or an empty string gives
	''' (SELECT NULL), a sort in no set order, without checking.
	''' </summary>
	Private Shared Function ValidatedOrderBy(ByVal strOrderBy As String) As String
		If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
		' The pattern accepts a comma-separated list of column references, optionally followed by
		' ASC or DESC in any case. Each reference is one or more dot-joined parts, and each part
		' is either plain word characters or a bracketed name of word characters and spaces. For
		' example "PosKitItemQty desc, [ProductCode]" passes, while "LEN(ProductCode)" throws
		' because parentheses are not allowed. The text is spliced straight into the SQL, so this
		' check is what limits ORDER BY to plain column names.
		If Not String.IsNullOrEmpty(strOrderBy) AndAlso Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
		Return strOrderBy
	End Function

	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosKitItem
		Using trace = New TraceObject()
			Try
				Dim dtReturn As clsDtPosKitItem
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim lst As New List(Of String)

				strSQL = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

				For Each aspParam In aspParams
					' This throw is inside the Try, so the general handler below catches it and
					' the caller sees it wrapped in a second ApplicationException.
					If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					' String values get LIKE so callers can pass patterns: "@ProductCode" with
					' value "AB%" becomes "[ProductCode] LIKE @ProductCode" and matches every code
					' starting with AB. Any other value type, such as a Guid or Integer, gets an
					' exact "=" comparison.
					If TypeOf aspParam.Value Is String Then
						' Trim strips "@" from both ends of the name, so "@PosKitID" maps to the
						' bracketed column [PosKitID].
						lst.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
					Else
						lst.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					End If
				Next
				' With no parameters the list stays empty and no WHERE is added, so every row
				' comes back. Two parameters, @PosKitID holding a Guid and @ProductCode holding a
				' string, give "WHERE [PosKitID] = @PosKitID AND [ProductCode] LIKE @ProductCode".
				If lst.Count > 0 Then strSQL &= " WHERE " & Join(lst.ToArray(), " AND ")

				' ORDER BY goes after the WHERE clause, as SQL requires. An empty strOrderBy gives
				' "ORDER BY (SELECT NULL)", so row order is then up to the server.
				strSQL &= " ORDER BY " & ValidatedOrderBy(strOrderBy)
				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()
					Using cmd As New SqlCommand(strSQL, cn)
						cmd.CommandTimeout = 60
						' The caller's own SqlParameter objects go into the command, so the
						' placeholder names written into the WHERE text bind to them by name.
						cmd.Parameters.AddRange(aspParams)
						Using dad As New SqlDataAdapter(cmd)
							dtReturn = New clsDtPosKitItem
							' The connection is already open, so Fill uses it and leaves it open;
							' the enclosing Using blocks then dispose the adapter, command and
							' connection.
							dad.Fill(dtReturn)
						End Using
					End Using
					cn.Close()
				End Using
				Return dtReturn
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				' Any other failure, including the validation exceptions thrown above, is traced
				' and wrapped with the original kept as InnerException. The message is prefixed
				' with a method label and the database's own message.
				Throw New ApplicationException("clsDbPosKitItem.GetDataTable: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Fetches the rows whose PosKitItemID equals the given Guid as a clsDtPosKitItem; with no
	''' match it returns an empty table rather than Nothing or an error.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal guidPosKitItemID As Guid) As clsDtPosKitItem
		Using trace = New TraceObject()
			Try
				Dim dtReturn As clsDtPosKitItem
				Dim strSQL As String

				strSQL = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID"

				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()
					Using cmd As New SqlCommand(strSQL, cn)
						cmd.CommandTimeout = 60
						' AddWithValue takes its SQL type from the Guid, so the key is sent as a
						' typed parameter and never as text inside the SQL string.
						cmd.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)
						Using dad As New SqlDataAdapter(cmd)
							dtReturn = New clsDtPosKitItem
							dad.Fill(dtReturn)
						End Using
					End Using
					cn.Close()
				End Using
				Return dtReturn
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItem.GetDataTable: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' The same single-ID lookup as GetDataTable(Guid) with a validated ORDER BY appended. The sort
	''' only affects the result when more than one row shares the ID.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal guidPosKitItemID As Guid) As clsDtPosKitItem
		Using trace = New TraceObject()
			Try
				Dim dtReturn As clsDtPosKitItem
				Dim strSQL As String

				' ValidatedOrderBy runs while this string is built, so a rejected sort expression
				' throws before any connection is opened.
				strSQL = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID ORDER BY " & ValidatedOrderBy(strOrderBy)

				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()
					Using cmd As New SqlCommand(strSQL, cn)
						cmd.CommandTimeout = 60
						cmd.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)
						Using dad As New SqlDataAdapter(cmd)
							dtReturn = New clsDtPosKitItem
							dad.Fill(dtReturn)
						End Using
					End Using
					cn.Close()
				End Using
				Return dtReturn
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItem.GetDataTable: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns every row of PosKitItem, unfiltered and unsorted, in a new clsDsPosKitItem.
	''' </summary>
	Friend Shared Function GetDataSet() As clsDsPosKitItem
		Using trace = New TraceObject()
			Try
				Dim dsReturn As clsDsPosKitItem
				Dim strSQL As String

				strSQL = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()
					Using cmd As New SqlCommand(strSQL, cn)
						cmd.CommandTimeout = 60
						Using dad As New SqlDataAdapter(cmd)
							dsReturn = New clsDsPosKitItem
							' Naming the source table "PosKitItem" makes the adapter load rows
							' into the set's DataTable of that name, creating the table if the set
							' has none.
							dad.Fill(dsReturn, "PosKitItem")
						End Using
					End Using
					cn.Close()
				End Using
				Return dsReturn
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItem.GetDataSet: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Unfiltered like GetDataSet(), but sorted by the validated strOrderBy.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsPosKitItem
		Using trace = New TraceObject()
			Try
				Dim dsReturn As clsDsPosKitItem
				Dim strSQL As String

				' The validated sort text is appended directly to the base SELECT, because this
				' overload has no WHERE clause.
				strSQL = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] ORDER BY " & ValidatedOrderBy(strOrderBy)

				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()
					Using cmd As New SqlCommand(strSQL, cn)
						cmd.CommandTimeout = 60
						Using dad As New SqlDataAdapter(cmd)
							dsReturn = New clsDsPosKitItem
							dad.Fill(dsReturn, "PosKitItem")
						End Using
					End Using
					cn.Close()
				End Using
				Return dsReturn
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItem.GetDataSet: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosKitItem
		Using trace = New TraceObject()
			Try
				Dim dsReturn As clsDsPosKitItem
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim lst As New List(Of String)

				strSQL = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					' Unlike the Like variants, this line does not check the value type, so each
					' condition is an equality test.
					lst.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
				Next
				If lst.Count > 0 Then strSQL &= " WHERE " & Join(lst.ToArray(), " AND ")

				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()
					Using cmd As New SqlCommand(strSQL, cn)
						cmd.CommandTimeout = 60
						' The parameters are attached only after the SQL text is complete; their
						' names must match the placeholders generated in the loop above.
						cmd.Parameters.AddRange(aspParams)
						Using dad As New SqlDataAdapter(cmd)
							dsReturn = New clsDsPosKitItem
							dad.Fill(dsReturn, "PosKitItem")
						End Using
					End Using
					cn.Close()
				End Using
				Return dsReturn
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItem.GetDataSet: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' The equality filter of GetDataSet(ParamArray) plus an ORDER BY. strOrderBy comes first
	''' because a ParamArray must be the last parameter.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosKitItem
		Using trace = New TraceObject()
			Try
				Dim dsReturn As clsDsPosKitItem
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim lst As New List(Of String)

				strSQL = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					lst.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
				Next
				If lst.Count > 0 Then strSQL &= " WHERE " & Join(lst.ToArray(), " AND ")

				' The sort is validated only after the parameter loop, so a bad parameter name is
				' reported before a bad sort expression.
				strSQL &= " ORDER BY " & ValidatedOrderBy(strOrderBy)
				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()
					Using cmd As New SqlCommand(strSQL, cn)
						cmd.CommandTimeout = 60
						cmd.Parameters.AddRange(aspParams)
						Using dad As New SqlDataAdapter(cmd)
							dsReturn = New clsDsPosKitItem
							dad.Fill(dsReturn, "PosKitItem")
						End Using
					End Using
					cn.Close()
				End Using
				Return dsReturn
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItem.GetDataSet: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Function
	''' <summary>
	''' The LIKE-for-strings filter of GetDataTableLikeSort without a sort, returned as a
	''' clsDsPosKitItem instead of a table.
	''' </summary>
	Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosKitItem
		Using trace = New TraceObject()
			Try
				Dim dsReturn As clsDsPosKitItem
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim lst As New List(Of String)

				strSQL = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					' Under LIKE, a string with no "%" or "_" matches much as equality would,
					' while those characters in the value act as wildcards.
					If TypeOf aspParam.Value Is String Then
						lst.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
					Else
						lst.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					End If
				Next
				' Conditions of both kinds share one AND chain, so a row must satisfy every
				' parameter to be returned.
				If lst.Count > 0 Then strSQL &= " WHERE " & Join(lst.ToArray(), " AND ")

				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()
					Using cmd As New SqlCommand(strSQL, cn)
						cmd.CommandTimeout = 60
						cmd.Parameters.AddRange(aspParams)
						Using dad As New SqlDataAdapter(cmd)
							dsReturn = New clsDsPosKitItem
							dad.Fill(dsReturn, "PosKitItem")
						End Using
					End Using
					cn.Close()
				End Using
				Return dsReturn
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItem.GetDataSet: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Combines the LIKE filter of GetDataSetLike with the validated ORDER BY of GetDataSetSort,
	''' returning the data set form.
	''' </summary>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosKitItem
		Using trace = New TraceObject()
			Try
				Dim dsReturn As clsDsPosKitItem
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim lst As New List(Of String)

				strSQL = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					If TypeOf aspParam.Value Is String Then
						lst.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
					Else
						lst.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					End If
				Next
				If lst.Count > 0 Then strSQL &= " WHERE " & Join(lst.ToArray(), " AND ")

				' When no parameters are passed, this ORDER BY follows the bare FROM clause
				' directly.
				strSQL &= " ORDER BY " & ValidatedOrderBy(strOrderBy)
				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()
					Using cmd As New SqlCommand(strSQL, cn)
						cmd.CommandTimeout = 60
						cmd.Parameters.AddRange(aspParams)
						Using dad As New SqlDataAdapter(cmd)
							dsReturn = New clsDsPosKitItem
							dad.Fill(dsReturn, "PosKitItem")
						End Using
					End Using
					cn.Close()
				End Using
				Return dsReturn
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItem.GetDataSet: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' A single-ID lookup in data set form; apart from the label in its error message it runs the
	''' same query as GetRecord(Guid).
	''' </summary>
	Friend Shared Function GetDataSet(ByVal guidPosKitItemID As Guid) As clsDsPosKitItem
		Using trace = New TraceObject()
			Try
				Dim dsReturn As clsDsPosKitItem
				Dim strSQL As String

				strSQL = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID"

				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()
					Using cmd As New SqlCommand(strSQL, cn)
						cmd.CommandTimeout = 60
						' The Guid is bound to the @PosKitItemID placeholder in the fixed WHERE
						' clause, so no caller text reaches the SQL string.
						cmd.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)
						Using dad As New SqlDataAdapter(cmd)
							dsReturn = New clsDsPosKitItem
							dad.Fill(dsReturn, "PosKitItem")
						End Using
					End Using
					cn.Close()
				End Using
				Return dsReturn
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItem.GetDataSet: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' A single-ID lookup in data set form with a validated sort; as with the table version, the
	''' sort matters only when several rows share the ID.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal guidPosKitItemID As Guid) As clsDsPosKitItem
		Using trace = New TraceObject()
			Try
				Dim dsReturn As clsDsPosKitItem
				Dim strSQL As String

				strSQL = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID ORDER BY " & ValidatedOrderBy(strOrderBy)

				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()
					Using cmd As New SqlCommand(strSQL, cn)
						cmd.CommandTimeout = 60
						cmd.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)
						Using dad As New SqlDataAdapter(cmd)
							dsReturn = New clsDsPosKitItem
							dad.Fill(dsReturn, "PosKitItem")
						End Using
					End Using
					cn.Close()
				End Using
				Return dsReturn
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItem.GetDataSet: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Looks up by PosKitItemID but returns a whole data set. Callers read the record from its
	''' PosKitItem table, which is empty when no row matches.
	''' </summary>
	Friend Shared Function GetRecord(ByVal guidPosKitItemID As Guid) As clsDsPosKitItem
		Using trace = New TraceObject()
			Try
				Dim dsReturn As clsDsPosKitItem
				Dim strSQL As String

				strSQL = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID"

				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()
					Using cmd As New SqlCommand(strSQL, cn)
						cmd.CommandTimeout = 60
						cmd.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)
						Using dad As New SqlDataAdapter(cmd)
							dsReturn = New clsDsPosKitItem
							dad.Fill(dsReturn, "PosKitItem")
						End Using
					End Using
					cn.Close()
				End Using
				Return dsReturn
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				' Errors here carry the GetRecord label, so traces tell this lookup apart from the
				' identical GetDataSet(Guid) query.
				Throw New ApplicationException("clsDbPosKitItem.GetRecord: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' An equality filter over any columns the parameters name. Nothing limits the result to one
	''' row, so several matches all land in the returned set.
	''' </summary>
	Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosKitItem
		Using trace = New TraceObject()
			Try
				Dim dsReturn As clsDsPosKitItem
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim lst As New List(Of String)

				strSQL = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					lst.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
				Next
				If lst.Count > 0 Then strSQL &= " WHERE " & Join(lst.ToArray(), " AND ")

				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()
					Using cmd As New SqlCommand(strSQL, cn)
						cmd.CommandTimeout = 60
						' As in the other parameter overloads, the caller's SqlParameter objects
						' are attached directly to the command's collection.
						cmd.Parameters.AddRange(aspParams)
						Using dad As New SqlDataAdapter(cmd)
							dsReturn = New clsDsPosKitItem
							dad.Fill(dsReturn, "PosKitItem")
						End Using
					End Using
					cn.Close()
				End Using
				Return dsReturn
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItem.GetRecord: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Function

#End Region

End Class
