Imports System.Data.SqlClient
Imports System.Collections.Generic

Partial Public NotInheritable Class clsDbSalesShiftPayments

#Region " GetData "

	''' <summary>
	''' Εκτελεί "SELECT AssignedField1, ... FROM TableName WHERE KeyField1 = @keyField1, ..." στην σύνδεση scConnection για να αιτηθεί και να συγκεντρώσει τα δεδομένα στο DataSet dsSalesShiftPayments
	''' </summary>
	''' <param name="dsDataSet">Το DataSet που θα περιέχει τα αποτελέσματα της εντολής</param>
	''' <param name="scConnection">Η σύνδεση που θα χρησιμοποιηθεί για την εκτέλεση της εντολής</param>
	''' <remarks>Μην καλείς αυτήν τη συνάρτηση από τον κώδικα αν δεν γνωρίζεις τι ακριβώς κάνεις. Είναι χρήσιμη για να διατηρηθούν όλα τα Fill να χρησιμοποιούν <i>τα ίδια SELECT</i> στο ίδιο το σημείο</remarks>
	Friend Shared Sub Fill(
		ByVal dsDataSet As DataSet,
		ByVal scConnection As SqlConnection,
		ByVal lngfldSalesShiftID As Int64,
		ByVal lngfldPaymentID As Int64
		)

		' Keyed read on a caller-supplied connection with no transaction. It shares its column
		' list with the other Fill methods so that every variant returns the same DataTable shape.
		Using mtoTrace As New modPerformance.TraceObject

			Dim strSQLCommand As String

			Try
				strSQLCommand = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] " _
					& "FROM [SalesShiftPayments] " _
					& "WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID"

				Using scmdCommand As New SqlCommand(strSQLCommand, scConnection)
					' 60 seconds, double the 30-second default of SqlCommand.
					scmdCommand.CommandTimeout = 60

					'keyfields
					scmdCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
					' Both keys are Int64, so AddWithValue sends them as bigint. The WHERE selects
					' the rows of one (fldSalesShiftID, fldPaymentID) pair.
					scmdCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

					Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
						' Rows go into the DataSet table named SalesShiftPayments, which is
						' created on first use. Repeated calls on the same DataSet add to that
						' table. Rows with a matching key are refreshed instead of duplicated only
						' if the table has a primary key defined. If scConnection is closed, Fill
						' opens it and closes it again; an open connection is left open.
						sdaDataAdapter.Fill(dsDataSet, "SalesShiftPayments")
					End Using
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				' το Rethrow προωθεί το exception χωρίς να μας ενδιαφέρει να το logάρουμε
				mtoTrace.Exception(exThreadAbort)

				' A bare Throw keeps the original exception and its stack trace. This separate
				' catch stops the abort from being wrapped in ApplicationException by the catch
				' below. The runtime re-raises a ThreadAbortException at the end of the Catch in
				' any case.
				Throw

			Catch ex As Exception
				mtoTrace.Exception(ex)

				' Every other failure, SQL errors included, reaches callers as
				' ApplicationException with the original kept as InnerException. Callers that need
				' SqlException details must read InnerException.
				Throw New ApplicationException("clsDbSalesShiftPayments.Fill: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Εκτελεί "SELECT AssignedField1, ... FROM TableName WHERE KeyField1 = @keyField1, ... ORDER BY..." στην σύνδεση scConnection για να αιτηθεί και να συγκεντρώσει τα δεδομένα στο DataSet dsSalesShiftPayments
	''' </summary>
	''' <param name="dsDataSet">Το DataSet που θα περιέχει τα αποτελέσματα της εντολής</param>
	''' <param name="scConnection">Η σύνδεση που θα χρησιμοποιηθεί για την εκτέλεση της εντολής</param>
	Friend Shared Sub FillSort(
		ByVal dsDataSet As DataSet,
		ByVal strOrderBy As String,
		ByVal scConnection As SqlConnection,
		ByVal lngfldSalesShiftID As Int64,
		ByVal lngfldPaymentID As Int64
		)

		Using mtoTrace As New modPerformance.TraceObject

			Dim strSQLCommand As String

			Try
				' strOrderBy is appended as SQL text after ORDER BY, so it must be a
				' column list such as "[fldPaymentID] DESC".
				' The WHERE narrows the result to
				' one key pair, so the ordering only matters among the rows of that pair.
				strSQLCommand = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] " _
					& "FROM [SalesShiftPayments] " _
					& "WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scmdCommand As New SqlCommand(strSQLCommand, scConnection)
					scmdCommand.CommandTimeout = 60

					'keyfields
					scmdCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
					scmdCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

					Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
						sdaDataAdapter.Fill(dsDataSet, "SalesShiftPayments")
					End Using
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				' το Rethrow προωθεί το exception χωρίς να μας ενδιαφέρει να το logάρουμε
				mtoTrace.Exception(exThreadAbort)

				Throw

			Catch ex As Exception
				mtoTrace.Exception(ex)

				Throw New ApplicationException("clsDbSalesShiftPayments.Fill: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Εκτελεί "SELECT AssignedField1, ... FROM TableName WHERE KeyField1 = @keyField1, ..." στις συναλλαγή stTransaction για να αιτηθεί και να συγκεντρώσει τα δεδομένα στο DataSet dsSalesShiftPayments.
	''' </summary>
	''' <param name="dsDataSet">Το DataSet που θα περιέχει τα αποτελέσματα της εντολής</param>
	''' <param name="scConnection">Κανονικά,Nothing για να χρησιμοποιηθεί η σύνδεση της συναλλαγής ή αντίθετα, η σύνδεση στην οποία θα τρέξει η εντολή</param>
	''' <param name="stTransaction">Η συναλλαγή για την εκτέλεση της εντολής</param>
	Friend Shared Sub Fill(
		ByVal dsDataSet As DataSet,
		ByVal scConnection As SqlConnection,
		ByVal stTransaction As SqlTransaction
		)

		Using mtoTrace As New modPerformance.TraceObject

			Dim strSQLCommand As String

			Try
				' There is no WHERE, so this returns every row of SalesShiftPayments, read within
				' stTransaction.
				strSQLCommand = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] " _
					& "FROM [SalesShiftPayments]"

				' When scConnection has a pending local transaction, SqlClient rejects a command
				' that does not carry it. stTransaction must be that transaction, and Nothing is
				' allowed only when no transaction is pending.
				Using scmdCommand As New SqlCommand(strSQLCommand, scConnection, stTransaction)
					scmdCommand.CommandTimeout = 60

					Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
						sdaDataAdapter.Fill(dsDataSet, "SalesShiftPayments")
					End Using
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				' το Rethrow προωθεί το exception χωρίς να μας ενδιαφέρει να το logάρουμε
				mtoTrace.Exception(exThreadAbort)

				Throw

			Catch ex As Exception
				mtoTrace.Exception(ex)

				Throw New ApplicationException("clsDbSalesShiftPayments.Fill: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Εκτελεί "SELECT AssignedField1, ... FROM TableName WHERE KeyField1 = @keyField1, ... ORDER BY" στις συναλλαγή stTransaction για να αιτηθεί και να συγκεντρώσει τα δεδομένα στο DataSet dsSalesShiftPayments.
	''' </summary>
	''' <param name="dsDataSet">Το DataSet που θα περιέχει τα αποτελέσματα της εντολής</param>
	''' <param name="scConnection">Κανονικά,Nothing για να χρησιμοποιηθεί η σύνδεση της συναλλαγής ή αντίθετα, η σύνδεση στην οποία θα τρέξει η εντολή</param>
	''' <param name="stTransaction">Η συναλλαγή για την εκτέλεση της εντολής</param>
	Friend Shared Sub FillSort(
		ByVal dsDataSet As DataSet,
		ByVal strOrderBy As String,
		ByVal scConnection As SqlConnection,
		ByVal stTransaction As SqlTransaction
		)

		Using mtoTrace As New modPerformance.TraceObject

			Dim strSQLCommand As String

			Try
				' strOrderBy follows ORDER BY directly, with no WHERE, so all rows come back in
				' the order it names.
				strSQLCommand = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] " _
					& "FROM [SalesShiftPayments] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scmdCommand As New SqlCommand(strSQLCommand, scConnection, stTransaction)
					scmdCommand.CommandTimeout = 60

					Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
						sdaDataAdapter.Fill(dsDataSet, "SalesShiftPayments")
					End Using
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				' το Rethrow προωθεί το exception χωρίς να μας ενδιαφέρει να το logάρουμε
				mtoTrace.Exception(exThreadAbort)

				Throw

			Catch ex As Exception
				mtoTrace.Exception(ex)

				Throw New ApplicationException("clsDbSalesShiftPayments.Fill: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)

			End Try

		End Using

	End Sub


	''' <summary>
	''' Εκτελεί "SELECT AssignedField1, ... FROM TableName WHERE KeyField1 = @keyField1, ..." στην σύνδεση scConnection για να αιτηθεί και να συγκεντρώσει τα δεδομένα αναζητώντας τα όπως φαίνονται στα aspParams στο DataSet dsSalesShiftPayments
	''' </summary>
	''' <param name="dsDataSet">Το DataSet που θα περιέχει τα αποτελέσματα της εντολής</param>
	''' <param name="scConnection">Κανονικά,Nothing για να χρησιμοποιηθεί η σύνδεση της συναλλαγής ή αντίθετα, η σύνδεση στην οποία θα τρέξει η εντολή</param>
	''' <param name="stTransaction">Η συναλλαγή για την εκτέλεση της εντολής</param>
	''' <param name="aspParams">Τα ονόματα και οι τιμές των πεδίων προς αναζήτηση τα οποία θα επιστρέψει η εντολή</param>
	''' <remarks>Mένουν συμβατά με την εντολή μόνον τα κλειδία και τα πεδία που ΔΕΝ είναι NULL αφού θα συμπεριληφθούν στο SQL WHERE ως ANDs με ισότητα μεταξύ ονόματος παραμέτρου (π.χ. @fldMyField) και πεδίου</remarks>
	Friend Shared Sub Fill(
		ByVal dsDataSet As DataSet,
		ByVal scConnection As SqlConnection,
		ByVal stTransaction As SqlTransaction,
		ParamArray aspParams As SqlParameter()
		)

		' Filter read: each parameter becomes an equality test on the column of the same name, and
		' all tests must hold.
		Using mtoTrace As New modPerformance.TraceObject

			Dim strSQLCommand As String
			Dim spmParameter As SqlParameter
			Dim lstrWhereClauses As New List(Of String)

			Try

				strSQLCommand = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] " _
					& "FROM [SalesShiftPayments]"

				'seach for the WHERE arguments
				For Each spmParameter In aspParams
					' Each parameter name does two jobs. With the '@' it is the placeholder, and
					' with '@' trimmed it is the column name, so "@fldPaymentID" yields
					' "[fldPaymentID] = @fldPaymentID". The name must therefore match a column of
					' SalesShiftPayments exactly.
					If Not spmParameter.ParameterName.StartsWith("@") Then
						' This is thrown inside the Try, so callers receive it wrapped in the
						' outer ApplicationException, with this one as InnerException.
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParameter.ParameterName)
					End If

					' A DBNull.Value parameter produces "= NULL", which matches no row under the
					' default ANSI_NULLS setting.
					lstrWhereClauses.Add("[" & spmParameter.ParameterName.Trim("@"c) & "] = " & spmParameter.ParameterName)
				Next

				If lstrWhereClauses.Count > 0 Then
					' The conditions are joined with AND. Two parameters give "WHERE
					' [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID".
					' With no parameters every row of the table is returned. Passing Nothing
					' instead of an array fails in the loop above and surfaces as
					' ApplicationException.
					strSQLCommand = strSQLCommand & " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")
				End If

				Using scmdCommand As New SqlCommand(strSQLCommand, scConnection, stTransaction)
					scmdCommand.CommandTimeout = 60
					' The caller's SqlParameter instances now belong to this command's collection.
					' A SqlParameter can belong to only one collection, so pass new instances to
					' any later call.
					scmdCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
						sdaDataAdapter.Fill(dsDataSet, "SalesShiftPayments")
					End Using
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				' το Rethrow προωθεί το exception χωρίς να μας ενδιαφέρει να το logάρουμε
				mtoTrace.Exception(exThreadAbort)

				Throw

			Catch ex As Exception
				mtoTrace.Exception(ex)

				Throw New ApplicationException("clsDbSalesShiftPayments.Fill: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Εκτελεί "SELECT AssignedField1, ... FROM TableName WHERE KeyField1 = @keyField1, ... ORDER BY" στην σύνδεση scConnection για να αιτηθεί και να συγκεντρώσει τα δεδομένα αναζητώντας τα όπως φαίνονται στα aspParams στο DataSet dsSalesShiftPayments
	''' </summary>
	''' <param name="dsDataSet">Το DataSet που θα περιέχει τα αποτελέσματα της εντολής</param>
	''' <param name="scConnection">Κανονικά,Nothing για να χρησιμοποιηθεί η σύνδεση της συναλλαγής ή αντίθετα, η σύνδεση στην οποία θα τρέξει η εντολή</param>
	''' <param name="stTransaction">Η συναλλαγή για την εκτέλεση της εντολής</param>
	''' <param name="aspParams">Τα ονόματα και οι τιμές των πεδίων προς αναζήτηση τα οποία θα επιστρέψει η εντολή</param>
	''' <remarks>Mένουν συμβατά με την εντολή μόνον τα κλειδία και τα πεδία που ΔΕΝ είναι NULL αφού θα συμπεριληφθούν στο SQL WHERE ως ANDs με ισότητα μεταξύ ονόματος παραμέτρου (π.χ. @fldMyField) και πεδίου</remarks>
	Friend Shared Sub FillSort(
		ByVal dsDataSet As DataSet,
		ByVal strOrderBy As String,
		ByVal scConnection As SqlConnection,
		ByVal stTransaction As SqlTransaction,
		ParamArray aspParams As SqlParameter()
		)

		Using mtoTrace As New modPerformance.TraceObject

			Dim strSQLCommand As String
			Dim spmParameter As SqlParameter
			Dim lstrWhereClauses As New List(Of String)

			Try

				strSQLCommand = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] " _
					& "FROM [SalesShiftPayments]"

				'seach for the WHERE arguments
				For Each spmParameter In aspParams
					If Not spmParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParameter.ParameterName)
					End If

					' Same name-to-column rule as Fill: "@fldPaymentID" becomes "[fldPaymentID] =
					' @fldPaymentID".
					lstrWhereClauses.Add("[" & spmParameter.ParameterName.Trim("@"c) & "] = " & spmParameter.ParameterName)
				Next

				If lstrWhereClauses.Count > 0 Then
					strSQLCommand = strSQLCommand & " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")
				End If

				' ORDER BY must come after the WHERE, so it is appended only once the filter
				' conditions are in place.
				strSQLCommand = strSQLCommand & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scmdCommand As New SqlCommand(strSQLCommand, scConnection, stTransaction)
					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
						sdaDataAdapter.Fill(dsDataSet, "SalesShiftPayments")
					End Using
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				' το Rethrow προωθεί το exception χωρίς να μας ενδιαφέρει να το logάρουμε
				mtoTrace.Exception(exThreadAbort)

				Throw

			Catch ex As Exception
				mtoTrace.Exception(ex)

				Throw New ApplicationException("clsDbSalesShiftPayments.Fill: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Εκτελεί "SELECT AssignedField1, ... FROM TableName WHERE KeyField1 = @keyField1, ..." στην συναλλαγή stTransaction για να αιτηθεί και να συγκεντρώσει, με αναζήτηση LIKE, τα δεδομένα στο DataSet dsSalesShiftPayments
	''' </summary>
	''' <param name="dsDataSet">Το DataSet που θα περιέχει τα αποτελέσματα της εντολής</param>
	''' <param name="scConnection">Κανονικά,Nothing για να χρησιμοποιηθεί η σύνδεση της συναλλαγής ή αντίθετα, η σύνδεση στην οποία θα τρέξει η εντολή</param>
	''' <param name="stTransaction">Η συναλλαγή για την εκτέλεση της εντολής</param>
	''' <param name="aspParams">Τα ονόματα και οι τιμές των πεδίων προς αναζήτηση τα οποία θα επιστρέψει η εντολή</param>
	''' <remarks>Mένουν συμβατά με την εντολή μόνον τα κλειδία και τα πεδία που ΔΕΝ είναι NULL αφού θα συμπεριληφθούν στο SQL WHERE ως ANDs με ισότητα μεταξύ ονόματος παραμέτρου (π.χ. @fldMyField) και πεδίου</remarks>
	Friend Shared Sub FillLike(
		ByVal dsDataSet As DataSet,
		ByVal scConnection As SqlConnection,
		ByVal stTransaction As SqlTransaction,
		ParamArray aspParams As SqlParameter()
		)

		' Filter read like Fill, except that string-valued parameters use LIKE instead of "=".
		Using mtoTrace As New modPerformance.TraceObject

			Dim strSQLCommand As String
			Dim spmParameter As SqlParameter
			Dim lstrWhereClauses As New List(Of String)

			Try

				strSQLCommand = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] " _
					& "FROM [SalesShiftPayments]"

				For Each spmParameter In aspParams
					If Not spmParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParameter.ParameterName)
					End If

					' String values are compared with LIKE, so '%' and '_' inside them act as
					' wildcards: "ab%" matches any text that starts with ab. Every other value
					' type uses "=", including DBNull.Value, and under SQL Server's default
					' ANSI_NULLS setting "= NULL" matches no row.
					If TypeOf (spmParameter.Value) Is String Then
						lstrWhereClauses.Add("[" & spmParameter.ParameterName.Trim("@"c) & "] LIKE " & spmParameter.ParameterName)
					Else
						lstrWhereClauses.Add("[" & spmParameter.ParameterName.Trim("@"c) & "] = " & spmParameter.ParameterName)
					End If
				Next

				If lstrWhereClauses.Count > 0 Then
					strSQLCommand = strSQLCommand & " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")
				End If

				Using scmdCommand As New SqlCommand(strSQLCommand, scConnection, stTransaction)
					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
						sdaDataAdapter.Fill(dsDataSet, "SalesShiftPayments")
					End Using
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				' το Rethrow προωθεί το exception χωρίς να μας ενδιαφέρει να το logάρουμε
				mtoTrace.Exception(exThreadAbort)

				Throw

			Catch ex As Exception
				mtoTrace.Exception(ex)

				Throw New ApplicationException("clsDbSalesShiftPayments.Fill: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Εκτελεί "SELECT AssignedField1, ... FROM TableName WHERE KeyField1 = @keyField1, ... ORDER BY" στην συναλλαγή stTransaction για να αιτηθεί και να συγκεντρώσει, με αναζήτηση LIKE, τα δεδομένα στο DataSet dsSalesShiftPayments
	''' </summary>
	''' <param name="dsDataSet">Το DataSet που θα περιέχει τα αποτελέσματα της εντολής</param>
	''' <param name="scConnection">Κανονικά,Nothing για να χρησιμοποιηθεί η σύνδεση της συναλλαγής ή αντίθετα, η σύνδεση στην οποία θα τρέξει η εντολή</param>
	''' <param name="stTransaction">Η συναλλαγή για την εκτέλεση της εντολής</param>
	''' <param name="aspParams">Τα ονόματα και οι τιμές των πεδίων προς αναζήτηση τα οποία θα επιστρέψει η εντολή</param>
	''' <remarks>Mένουν συμβατά με την εντολή μόνον τα κλειδία και τα πεδία που ΔΕΝ είναι NULL αφού θα συμπεριληφθούν στο SQL WHERE ως ANDs με ισότητα μεταξύ ονόματος παραμέτρου (π.χ. @fldMyField) και πεδίου</remarks>
	Friend Shared Sub FillLikeSort(
		ByVal dsDataSet As DataSet,
		ByVal strOrderBy As String,
		ByVal scConnection As SqlConnection,
		ByVal stTransaction As SqlTransaction,
		ParamArray aspParams As SqlParameter()
		)

		Using mtoTrace As New modPerformance.TraceObject

			Dim strSQLCommand As String
			Dim spmParameter As SqlParameter
			Dim lstrWhereClauses As New List(Of String)

			Try

				strSQLCommand = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] " _
					& "FROM [SalesShiftPayments]"

				For Each spmParameter In aspParams
					If Not spmParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParameter.ParameterName)
					End If

					If TypeOf (spmParameter.Value) Is String Then
						lstrWhereClauses.Add("[" & spmParameter.ParameterName.Trim("@"c) & "] LIKE " & spmParameter.ParameterName)
					Else
						lstrWhereClauses.Add("[" & spmParameter.ParameterName.Trim("@"c) & "] = " & spmParameter.ParameterName)
					End If
				Next

				If lstrWhereClauses.Count > 0 Then
					strSQLCommand = strSQLCommand & " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")
				End If

				' Same ordering rule as FillSort: this is appended after the WHERE, and strOrderBy
				' is used as given.
				strSQLCommand = strSQLCommand & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scmdCommand As New SqlCommand(strSQLCommand, scConnection, stTransaction)
					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
						sdaDataAdapter.Fill(dsDataSet, "SalesShiftPayments")
					End Using
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				' το Rethrow προωθεί το exception χωρίς να μας ενδιαφέρει να το logάρουμε
				mtoTrace.Exception(exThreadAbort)

				Throw

			Catch ex As Exception
				mtoTrace.Exception(ex)

				Throw New ApplicationException("clsDbSalesShiftPayments.Fill: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Εκτελεί "SELECT AssignedField1, ... FROM TableName WHERE KeyField1 = @keyField1, ..." στην σύνδεση scConnection για να αιτηθεί και να συγκεντρώσει τα δεδομένα στο DataSet dsSalesShiftPayments
	''' </summary>
	''' <param name="dsDataSet">Το DataSet που θα περιέχει τα αποτελέσματα της εντολής</param>
	''' <param name="scConnection">Η σύνδεση που θα χρησιμοποιηθεί για την εκτέλεση της εντολής</param>
	''' <param name="stTransaction">Η Συναλλαγή στην οποία θα εντεθεί ή Nothing για να εκτελεστεί κατευθείαν στη σύνδεση</param>
	''' <remarks>Μην καλείς αυτήν τη συνάρτηση από τον κώδικα αν δεν γνωρίζεις τι ακριβώς κάνεις. Είναι χρήσιμη για να διατηρηθούν όλα τα Fill να χρησιμοποιούν <i>τα ίδια SELECT</i> στο ίδιο το σημείο</remarks>
	Friend Shared Sub Fill(
		ByVal dsDataSet As DataSet,
		ByVal scConnection As SqlConnection,
		ByVal stTransaction As SqlTransaction,
		ByVal lngfldSalesShiftID As Int64,
		ByVal lngfldPaymentID As Int64
		)

		' Keyed read inside stTransaction, so it sees changes that transaction has not yet
		' committed.
		Using mtoTrace As New modPerformance.TraceObject

			Dim strSQLCommand As String

			Try
				strSQLCommand = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] " _
					& "FROM [SalesShiftPayments] " _
					& "WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID"

				Using scmdCommand As New SqlCommand(strSQLCommand, scConnection, stTransaction)
					scmdCommand.CommandTimeout = 60

					'keyfields
					scmdCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
					scmdCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

					Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
						sdaDataAdapter.Fill(dsDataSet, "SalesShiftPayments")
					End Using
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				' το Rethrow προωθεί το exception χωρίς να μας ενδιαφέρει να το logάρουμε
				mtoTrace.Exception(exThreadAbort)

				Throw

			Catch ex As Exception
				mtoTrace.Exception(ex)

				Throw New ApplicationException("clsDbSalesShiftPayments.Fill: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

#End Region

#Region " DeleteData "

	''' <summary>
	''' Εκτελεί "DELETE FROM TableName WHERE KeyField1 = @keyField1, ..." σε μια νέα σύνδεση
	''' </summary>
	''' <param name="lngfldSalesShiftID">Το πεδίο Int64</param>
	''' <param name="lngfldPaymentID">Το πεδίο Int64</param>
	''' <remarks>Δημιουργεί και ανοίγει μια σύνδεση με την χρήση του <i>g_strConnectionString</i> και εκτελεί το DELETE</remarks>
	Friend Shared Sub Delete(
		ByVal lngfldSalesShiftID As Int64,
		ByVal lngfldPaymentID As Int64
		)

		' Keyed delete that owns its connection from open to close. Use the transaction overload
		' to delete together with other changes.
		Using mtoTrace As New modPerformance.TraceObject

			Dim strSQLCommand As String

			Try
				strSQLCommand = "DELETE FROM [SalesShiftPayments] " _
					& "WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID"

				' This opens its own connection from modGlobals.g_strConnectionString, so the
				' delete runs outside any caller transaction and commits as soon as it executes.
				Using scnConnection As New SqlConnection(modGlobals.g_strConnectionString)
					scnConnection.Open()

					Using scmdCommand As New SqlCommand(strSQLCommand, scnConnection)
						scmdCommand.CommandTimeout = 60

						'keyfields
						scmdCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
						scmdCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

						' The affected row count is ignored, so deleting a key pair that does not
						' exist completes without error.
						scmdCommand.ExecuteNonQuery()
					End Using
					' The connection is closed here before the Using disposes it, so it leaves the
					' pool as soon as the delete returns.
					scnConnection.Close()
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				' το Rethrow προωθεί το exception χωρίς να μας ενδιαφέρει να το logάρουμε
				mtoTrace.Exception(exThreadAbort)

				Throw

			Catch ex As Exception
				mtoTrace.Exception(ex)

				Throw New ApplicationException("clsDbSalesShiftPayments.Delete: Error deleting data from table ""SalesShiftPayments"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Εκτελεί "DELETE FROM TableName WHERE KeyField1 = @keyField1, ..." σε μια νέα σύνδεση. Αν τα παρεχόμενα SqlParameters είναι μέρος ενός πρωτεύοντος κλειδιού τότε το DELETE θα ήταν "single row", αλλιώς μπορεί να είναι "multi-row"
	''' </summary>
	''' <param name="aspParams">Τα ονόματα και οι τιμές των πεδίων προς αναζήτηση τα οποία θα σβήσει η εντολή</param>
	Friend Shared Sub Delete(ByVal ParamArray aspParams As SqlParameter())

		' Filter delete on its own connection. Each parameter narrows the rows removed, and none
		' means all rows.
		Using mtoTrace As New modPerformance.TraceObject

			Dim strSQLCommand As String
			Dim spmParameter As SqlParameter
			Dim lstrWhereClauses As New List(Of String)

			Try

				strSQLCommand = "DELETE FROM [SalesShiftPayments]"

				' The connection is opened before the parameter names are checked. A rejected name
				' still leaves through the Using, which closes the connection.
				Using scnConnection As New SqlConnection(modGlobals.g_strConnectionString)
					scnConnection.Open()

					' With no parameters the list stays empty, no WHERE is added, and the
					' statement deletes every row of SalesShiftPayments. Passing both
					' @fldSalesShiftID and @fldPaymentID gives the same WHERE as the keyed Delete.
					For Each spmParameter In aspParams
						If Not spmParameter.ParameterName.StartsWith("@") Then
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParameter.ParameterName)
						End If

						' Equality only; unlike FillLike, no LIKE is used when deleting.
						lstrWhereClauses.Add("[" & spmParameter.ParameterName.Trim("@"c) & "] = " & spmParameter.ParameterName)
					Next

					If lstrWhereClauses.Count > 0 Then
						strSQLCommand = strSQLCommand & " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")
					End If

					Using scmdCommand As New SqlCommand(strSQLCommand, scnConnection)
						scmdCommand.CommandTimeout = 60
						scmdCommand.Parameters.AddRange(aspParams)

						scmdCommand.ExecuteNonQuery()
					End Using
					scnConnection.Close()
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				' το Rethrow προωθεί το exception χωρίς να μας ενδιαφέρει να το logάρουμε
				mtoTrace.Exception(exThreadAbort)

				Throw

			Catch ex As Exception
				mtoTrace.Exception(ex)

				Throw New ApplicationException("clsDbSalesShiftPayments.Delete: Error deleting data from table ""SalesShiftPayments"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Εκτελεί "DELETE FROM TableName WHERE KeyField1 = @keyField1, ..." στην σύνδεση scConnection
	''' </summary>
	''' <param name="scConnection">Η σύνδεση που θα χρησιμοποιηθεί για την εκτέλεση της εντολής</param>
	''' <param name="lngfldSalesShiftID">Το πεδίο Int64</param>
	''' <param name="lngfldPaymentID">Το πεδίο Int64</param>
	Friend Shared Sub Delete(
		ByVal scConnection As SqlConnection,
		ByVal lngfldSalesShiftID As Int64,
		ByVal lngfldPaymentID As Int64
		)

		' Keyed delete on a caller-supplied open connection.
		Using mtoTrace As New modPerformance.TraceObject

			Dim strSQLCommand As String

			Try
				strSQLCommand = "DELETE FROM [SalesShiftPayments] WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID"

				' ExecuteNonQuery does not open the connection, unlike SqlDataAdapter.Fill, so
				' scConnection must already be open. If that connection has a pending transaction,
				' the overload that takes stTransaction is required.
				Using scmdCommand As New SqlCommand(strSQLCommand, scConnection)
					scmdCommand.CommandTimeout = 60

					'keyfields
					scmdCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
					scmdCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

					scmdCommand.ExecuteNonQuery()
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				' το Rethrow προωθεί το exception χωρίς να μας ενδιαφέρει να το logάρουμε
				mtoTrace.Exception(exThreadAbort)

				Throw

			Catch ex As Exception
				mtoTrace.Exception(ex)

				Throw New ApplicationException("clsDbSalesShiftPayments.Delete: Error deleting data from table ""SalesShiftPayments"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Εκτελεί "DELETE FROM TableName WHERE KeyField1 = @keyField1, ..." στην σύνδεση scConnection. Αν τα παρεχόμενα SqlParameters είναι μέρος ενός πρωτεύοντος κλειδιού τότε το DELETE θα ήταν "single row", αλλιώς μπορεί να είναι "multi-row"
	''' </summary>
	''' <param name="scConnection">Η σύνδεση που θα χρησιμοποιηθεί για την εκτέλεση της εντολής</param>
	''' <param name="aspParams">Τα ονόματα και οι τιμές των πεδίων προς αναζήτηση τα οποία θα σβήσει η εντολή</param>
	''' <remarks>Mένουν συμβατά με την εντολή μόνον τα κλειδία και τα πεδία που ΔΕΝ είναι NULL αφού θα συμπεριληφθούν στο SQL WHERE ως ANDs με ισότητα μεταξύ ονόματος παραμέτρου (π.χ. @fldMyField) και πεδίου</remarks>
	Friend Shared Sub Delete(
		ByVal scConnection As SqlConnection,
		ByVal ParamArray aspParams As SqlParameter()
		)

		Using mtoTrace As New modPerformance.TraceObject

			Dim strSQLCommand As String
			Dim spmParameter As SqlParameter
			Dim lstrWhereClauses As New List(Of String)

			Try

				strSQLCommand = "DELETE FROM [SalesShiftPayments]"

				' With no parameters no WHERE is added and every row of SalesShiftPayments is
				' deleted on scConnection.
				For Each spmParameter In aspParams
					If Not spmParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParameter.ParameterName)
					End If

					lstrWhereClauses.Add("[" & spmParameter.ParameterName.Trim("@"c) & "] = " & spmParameter.ParameterName)
				Next

				If lstrWhereClauses.Count > 0 Then
					strSQLCommand = strSQLCommand & " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")
				End If

				' scConnection must already be open here, and must have no pending transaction,
				' since this command carries none.
				Using scmdCommand As New SqlCommand(strSQLCommand, scConnection)
					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddRange(aspParams)

					scmdCommand.ExecuteNonQuery()
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				' το Rethrow προωθεί το exception χωρίς να μας ενδιαφέρει να το logάρουμε
				mtoTrace.Exception(exThreadAbort)

				Throw

			Catch ex As Exception
				mtoTrace.Exception(ex)

				Throw New ApplicationException("clsDbSalesShiftPayments.Delete: Error deleting data from table ""SalesShiftPayments"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Εκτελεί "DELETE FROM TableName WHERE KeyField1 = @keyField1, ..." στην συναλλαγή stTransaction
	''' </summary>
	''' <param name="scConnection">Η σύνδεση στην οποία θα τρέξει η εντολή ή Nothing για να χρησιμοποιηθεί η σύνδεση της συναλλαγής</param>
	''' <param name="stTransaction">Η συναλλαγή για την εκτέλεση της εντολής</param>
	''' <param name="lngfldSalesShiftID">Το πεδίο Int64</param>
	''' <param name="lngfldPaymentID">Το πεδίο Int64</param>
	Friend Shared Sub Delete(
		ByVal scConnection As SqlConnection,
		ByVal stTransaction As SqlTransaction,
		ByVal lngfldSalesShiftID As Int64,
		ByVal lngfldPaymentID As Int64
		)

		' Keyed delete inside stTransaction. It takes effect only when the caller commits.
		Using mtoTrace As New modPerformance.TraceObject

			Dim strSQLCommand As String

			Try
				strSQLCommand = "DELETE FROM [SalesShiftPayments] WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID"

				Using scmdCommand As New SqlCommand(strSQLCommand, scConnection, stTransaction)
					scmdCommand.CommandTimeout = 60

					'keyfields
					scmdCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
					scmdCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

					scmdCommand.ExecuteNonQuery()
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				' το Rethrow προωθεί το exception χωρίς να μας ενδιαφέρει να το logάρουμε
				mtoTrace.Exception(exThreadAbort)

				Throw

			Catch ex As Exception
				mtoTrace.Exception(ex)

				Throw New ApplicationException("clsDbSalesShiftPayments.Delete: Error deleting data from table ""SalesShiftPayments"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Εκτελεί "DELETE FROM TableName WHERE KeyField1 = @keyField1, ..." στην συναλλαγή stTransaction. Αν τα παρεχόμενα SqlParameters είναι μέρος ενός πρωτεύοντος κλειδιού τότε το DELETE θα ήταν "single row", αλλιώς μπορεί να είναι "multi-row"
	''' </summary>
	''' <param name="scConnection">Η σύνδεση στην οποία θα τρέξει η εντολή ή Nothing για να χρησιμοποιηθεί η σύνδεση της συναλλαγής</param>
	''' <param name="stTransaction">Η συναλλαγή για την εκτέλεση της εντολής</param>
	''' <param name="aspParams">Τα ονόματα και οι τιμές των πεδίων προς αναζήτηση τα οποία θα σβήσει η εντολή</param>
	''' <remarks>Mένουν συμβατά με την εντολή μόνον τα κλειδία και τα πεδία που ΔΕΝ είναι NULL αφού θα συμπεριληφθούν στο SQL WHERE ως ANDs με ισότητα μεταξύ ονόματος παραμέτρου (π.χ. @fldMyField) και πεδίου</remarks>
	Friend Shared Sub Delete(
		ByVal scConnection As SqlConnection,
		ByVal stTransaction As SqlTransaction,
		ByVal ParamArray aspParams As SqlParameter()
		)

		' Filter delete inside stTransaction, using the same name-to-column rule as the filter
		' Fill methods.
		Using mtoTrace As New modPerformance.TraceObject

			Dim strSQLCommand As String
			Dim spmParameter As SqlParameter
			Dim lstrWhereClauses As New List(Of String)

			Try

				strSQLCommand = "DELETE FROM [SalesShiftPayments]"

				' With no parameters no WHERE is added and every row of SalesShiftPayments is
				' deleted inside stTransaction, so a rollback of that transaction undoes it.
				For Each spmParameter In aspParams
					If Not spmParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParameter.ParameterName)
					End If

					lstrWhereClauses.Add("[" & spmParameter.ParameterName.Trim("@"c) & "] = " & spmParameter.ParameterName)
				Next

				If lstrWhereClauses.Count > 0 Then
					strSQLCommand = strSQLCommand & " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")
				End If

				Using scmdCommand As New SqlCommand(strSQLCommand, scConnection, stTransaction)
					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddRange(aspParams)

					scmdCommand.ExecuteNonQuery()
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				' το Rethrow προωθεί το exception χωρίς να μας ενδιαφέρει να το logάρουμε
				mtoTrace.Exception(exThreadAbort)

				Throw

			Catch ex As Exception
				mtoTrace.Exception(ex)

				Throw New ApplicationException("clsDbSalesShiftPayments.Delete: Error deleting data from table ""SalesShiftPayments"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

#End Region

End Class
