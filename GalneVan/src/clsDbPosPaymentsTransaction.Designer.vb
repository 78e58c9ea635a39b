Partial Public NotInheritable Class clsDbPosPaymentsTransaction

	Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPaymentsTransaction
		Using tr As New TraceObject
			Try
				Dim strSQL As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
				Dim lsWhere As New List(Of String)
				For Each spParam As SqlClient.SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					lsWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If lsWhere.Count > 0 Then strSQL &= " WHERE " & Join(lsWhere.ToArray, " AND ")

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Dim dsDataSet As New clsDsPosPaymentsTransaction
						sdAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
						Return dsDataSet
					End Using
				End Using

			Catch Ex As Threading.ThreadAbortException
				tr.Exception(Ex)
				Throw

			Catch Ex As Exception
				tr.Exception(Ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetRecord: Error retrieving data from table ""PosPaymentsTransaction"": " & Ex.Message, Ex)
			End Try
		End Using
	End Function


	Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPaymentsTransaction
		Using tr As New TraceObject
			Try
				Dim strSQL As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
				Dim lsWhere As New List(Of String)
				For Each spParam As SqlClient.SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String Then
						lsWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						lsWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If lsWhere.Count > 0 Then strSQL &= " WHERE " & Join(lsWhere.ToArray, " AND ")

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Dim dsDataSet As New clsDsPosPaymentsTransaction
						sdAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
						Return dsDataSet
					End Using
				End Using

			Catch Ex As Threading.ThreadAbortException
				tr.Exception(Ex)
				Throw

			Catch Ex As Exception
				tr.Exception(Ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetRecord: Error retrieving data from table ""PosPaymentsTransaction"": " & Ex.Message, Ex)
			End Try
		End Using
	End Function


	Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDrPosPaymentsTransaction
		Using tr As New TraceObject
			Dim drRow As clsDrPosPaymentsTransaction = Nothing
			Try
				Dim strSQL As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Using dtDataTable As New clsDtPosPaymentsTransaction
							sdAdapter.Fill(dtDataTable)
							If dtDataTable.Rows.Count > 0 Then drRow = CType(dtDataTable.Rows(0), clsDrPosPaymentsTransaction)
						End Using
					End Using
				End Using

			Catch Ex As Threading.ThreadAbortException
				tr.Exception(Ex)
				Throw

			Catch Ex As Exception
				tr.Exception(Ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataRow: Error retrieving data from table ""PosPaymentsTransaction"": " & Ex.Message, Ex)
			End Try
			Return drRow
		End Using
	End Function

	Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrPosPaymentsTransaction
		Using tr As New TraceObject
			Dim drRow As clsDrPosPaymentsTransaction = Nothing
			Try
				Dim strSQL As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
				Dim lsWhere As New List(Of String)
				For Each spParam As SqlClient.SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					lsWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If lsWhere.Count > 0 Then strSQL &= " WHERE " & Join(lsWhere.ToArray, " AND ")

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Using dtDataTable As New clsDtPosPaymentsTransaction
							sdAdapter.Fill(dtDataTable)
							If dtDataTable.Rows.Count > 0 Then drRow = CType(dtDataTable.Rows(0), clsDrPosPaymentsTransaction)
						End Using
					End Using
				End Using

			Catch Ex As Threading.ThreadAbortException
				tr.Exception(Ex)
				Throw

			Catch Ex As Exception
				tr.Exception(Ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataRow: Error retrieving data from table ""PosPaymentsTransaction"": " & Ex.Message, Ex)
			End Try
			Return drRow
		End Using
	End Function

	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrPosPaymentsTransaction
		Using tr As New TraceObject
			Dim drRow As clsDrPosPaymentsTransaction = Nothing
			Try
				Dim strSQL As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
				Dim lsWhere As New List(Of String)
				For Each spParam As SqlClient.SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String Then
						lsWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						lsWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If lsWhere.Count > 0 Then strSQL &= " WHERE " & Join(lsWhere.ToArray, " AND ")

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Using dtDataTable As New clsDtPosPaymentsTransaction
							sdAdapter.Fill(dtDataTable)
							If dtDataTable.Rows.Count > 0 Then drRow = CType(dtDataTable.Rows(0), clsDrPosPaymentsTransaction)
						End Using
					End Using
				End Using

			Catch Ex As Threading.ThreadAbortException
				tr.Exception(Ex)
				Throw

			Catch Ex As Exception
				tr.Exception(Ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataRow: Error retrieving data from table ""PosPaymentsTransaction"": " & Ex.Message, Ex)
			End Try
			Return drRow
		End Using
	End Function

	Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidTransactionGuid As System.Guid) As clsDrPosPaymentsTransaction
		Using tr As New TraceObject
			Dim drRow As clsDrPosPaymentsTransaction = Nothing
			Try
				Dim strSQL As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction] WHERE [TransactionGuid] = @TransactionGuid"
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)
					Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Using dtDataTable As New clsDtPosPaymentsTransaction
							sdAdapter.Fill(dtDataTable)
							If dtDataTable.Rows.Count > 0 Then drRow = CType(dtDataTable.Rows(0), clsDrPosPaymentsTransaction)
						End Using
					End Using
				End Using

			Catch Ex As Threading.ThreadAbortException
				tr.Exception(Ex)
				Throw

			Catch Ex As Exception
				tr.Exception(Ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataRow: Error retrieving data from table ""PosPaymentsTransaction"": " & Ex.Message, Ex)
			End Try
			Return drRow
		End Using
	End Function

	Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDtPosPaymentsTransaction
		Using tr As New TraceObject
			Try
				Dim strSQL As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Dim dtDataTable As New clsDtPosPaymentsTransaction
						sdAdapter.Fill(dtDataTable)
						Return dtDataTable
					End Using
				End Using

			Catch Ex As Threading.ThreadAbortException
				tr.Exception(Ex)
				Throw

			Catch Ex As Exception
				tr.Exception(Ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataTable: Error retrieving data from table ""PosPaymentsTransaction"": " & Ex.Message, Ex)
			End Try
		End Using
	End Function

	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDtPosPaymentsTransaction
		Using tr As New TraceObject
			Try
				If strOrderBy Is Nothing OrElse Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
				Dim strSQL As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction] ORDER BY " & strOrderBy
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Dim dtDataTable As New clsDtPosPaymentsTransaction
						sdAdapter.Fill(dtDataTable)
						Return dtDataTable
					End Using
				End Using

			Catch Ex As Threading.ThreadAbortException
				tr.Exception(Ex)
				Throw

			Catch Ex As Exception
				tr.Exception(Ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataTable: Error retrieving data from table ""PosPaymentsTransaction"": " & Ex.Message, Ex)
			End Try
		End Using
	End Function

	Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosPaymentsTransaction
		Using tr As New TraceObject
			Try
				Dim strSQL As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
				Dim lsWhere As New List(Of String)
				For Each spParam As SqlClient.SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					lsWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If lsWhere.Count > 0 Then strSQL &= " WHERE " & Join(lsWhere.ToArray, " AND ")

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Dim dtDataTable As New clsDtPosPaymentsTransaction
						sdAdapter.Fill(dtDataTable)
						Return dtDataTable
					End Using
				End Using

			Catch Ex As Threading.ThreadAbortException
				tr.Exception(Ex)
				Throw

			Catch Ex As Exception
				tr.Exception(Ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataTable: Error retrieving data from table ""PosPaymentsTransaction"": " & Ex.Message, Ex)
			End Try
		End Using
	End Function

	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosPaymentsTransaction
		Using tr As New TraceObject
			Try
				Dim strSQL As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
				Dim lsWhere As New List(Of String)
				For Each spParam As SqlClient.SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					lsWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If lsWhere.Count > 0 Then strSQL &= " WHERE " & Join(lsWhere.ToArray, " AND ")

				If strOrderBy Is Nothing OrElse Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
				strSQL &= " ORDER BY " & strOrderBy
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Dim dtDataTable As New clsDtPosPaymentsTransaction
						sdAdapter.Fill(dtDataTable)
						Return dtDataTable
					End Using
				End Using

			Catch Ex As Threading.ThreadAbortException
				tr.Exception(Ex)
				Throw

			Catch Ex As Exception
				tr.Exception(Ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataTable: Error retrieving data from table ""PosPaymentsTransaction"": " & Ex.Message, Ex)
			End Try
		End Using
	End Function

	Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosPaymentsTransaction
		Using tr As New TraceObject
			Try
				Dim strSQL As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
				Dim lsWhere As New List(Of String)
				For Each spParam As SqlClient.SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String Then
						lsWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						lsWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If lsWhere.Count > 0 Then strSQL &= " WHERE " & Join(lsWhere.ToArray, " AND ")

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Dim dtDataTable As New clsDtPosPaymentsTransaction
						sdAdapter.Fill(dtDataTable)
						Return dtDataTable
					End Using
				End Using

			Catch Ex As Threading.ThreadAbortException
				tr.Exception(Ex)
				Throw

			Catch Ex As Exception
				tr.Exception(Ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataTable: Error retrieving data from table ""PosPaymentsTransaction"": " & Ex.Message, Ex)
			End Try
		End Using
	End Function

End Class
