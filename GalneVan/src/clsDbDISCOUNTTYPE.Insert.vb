' Inserts rows into the DISCOUNTTYPE table through parameterized INSERT statements. There are four
' variants: with a server-generated or a caller-supplied key, and taking values either as
' arguments or from a clsDrDISCOUNTTYPE row. Each variant comes in three connection modes: it
' opens and closes its own connection, it uses an open connection the caller owns, or it uses that
' connection plus the caller's transaction. For generated keys, SELECT @@Identity runs right after
' the INSERT on the same connection to read the new ID back. Every method runs inside a
' TraceObject, reports failures to it and rethrows them.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbDISCOUNTTYPE

	''' <summary>
	''' Opens its own connection and inserts with a server-generated key. It returns the new ID,
	''' read back on that same connection before the connection is closed.
	''' </summary>
	Friend Shared Function Insert(ByVal strfldDiscountTypeDescription As String, ByVal blnfldDiscountTypeActive As Boolean, ByVal decfldDiscountTypePercentage As Decimal?) As Long
		' The TraceObject is held in a Using so it is disposed on every exit path, including both
		' rethrows below.
		Using objTrace As New modPerformance.TraceObject()
			Dim lngNewID As Long
			Try
				' fldDiscountTypeID is left out so the server assigns the key. Values travel only
				' as parameters, so the description text never becomes part of the SQL string.
				Dim strSQL As String = "INSERT INTO [DISCOUNTTYPE] ([fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage]) VALUES (@fldDiscountTypeDescription, @fldDiscountTypeActive, @fldDiscountTypePercentage)"
				Using scConn As New SqlConnection(modGlobals.g_strConnectionString)
					scConn.Open()
					Using scCommand As New SqlCommand(strSQL, scConn)
						' The timeout is in seconds. A command running longer than 5 s raises a
						' SqlException, which the general Catch wraps like any other failure.
						scCommand.CommandTimeout = 5
						' No size is given, so the parameter length follows the string passed. A
						' Nothing description leaves Value as Nothing, which ADO.NET treats as a
						' parameter that was not supplied, and the statement fails.
						scCommand.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = strfldDiscountTypeDescription
						scCommand.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = blnfldDiscountTypeActive
						' An empty Decimal? boxes to Nothing, which would also count as a missing
						' parameter. It is therefore mapped to DBNull.Value explicitly so SQL NULL
						' is stored.
						If Not decfldDiscountTypePercentage.HasValue Then
							scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = DBNull.Value
						Else
							' Money keeps four decimal places, so a value such as 12.5 arrives as
							' 12.5000.
							scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = decfldDiscountTypePercentage
						End If
						scCommand.ExecuteNonQuery()
					End Using
					' This must run after ExecuteNonQuery and on the same connection. @@Identity
					' is tracked per session, so a different connection would not see this
					' insert's key.
					Using scIdentity As New SqlCommand("SELECT @@Identity", scConn)
						scIdentity.CommandTimeout = 5
						' @@Identity comes back as a numeric value and is converted to Long here.
						' If the session has produced no identity value, ExecuteScalar returns
						' DBNull, CLng throws InvalidCastException, and that exception is wrapped
						' below.
						lngNewID = CLng(scIdentity.ExecuteScalar())
					End Using
					scConn.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				' Any other failure, such as connection, timeout, constraint or conversion, is
				' reported to the trace. It is then rethrown as ApplicationException with the
				' original as InnerException, so callers deal with one exception type.
				Throw New ApplicationException("clsDbDISCOUNTTYPE.Insert: Error inserting record to table ""DISCOUNTTYPE"": " & ex.Message, ex)
			End Try
			' This line is reached only when no exception occurred, so a returned value is always
			' the key read back from the server.
			Return lngNewID
		End Using
	End Function

	''' <summary>
	''' Works like the first overload, but the caller supplies the key. Nothing is read back, so the
	''' call ends after the single INSERT.
	''' </summary>
	Friend Shared Sub Insert(ByVal lngfldDiscountTypeID As Long, ByVal strfldDiscountTypeDescription As String, ByVal blnfldDiscountTypeActive As Boolean, ByVal decfldDiscountTypePercentage As Decimal?)
		Using objTrace As New modPerformance.TraceObject()
			Try
				' Sends an explicit key. If fldDiscountTypeID is an identity column, SQL Server
				' rejects this unless IDENTITY_INSERT is ON for the table in this session. Because
				' this method opens a fresh connection, no such setting can come from a caller's
				' session.
				Dim strSQL As String = "INSERT INTO [DISCOUNTTYPE] ([fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage]) VALUES (@fldDiscountTypeID, @fldDiscountTypeDescription, @fldDiscountTypeActive, @fldDiscountTypePercentage)"
				Using scConn As New SqlConnection(modGlobals.g_strConnectionString)
					scConn.Open()
					Using scCommand As New SqlCommand(strSQL, scConn)
						scCommand.CommandTimeout = 5
						' BigInt matches the Long argument, so 42 is sent as bigint 42.
						scCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
						scCommand.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = strfldDiscountTypeDescription
						scCommand.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = blnfldDiscountTypeActive
						If Not decfldDiscountTypePercentage.HasValue Then
							scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = decfldDiscountTypePercentage
						End If
						scCommand.ExecuteNonQuery()
					End Using
					scConn.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbDISCOUNTTYPE.Insert: Error inserting record to table ""DISCOUNTTYPE"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Row-based form of the auto-key insert. It reads the three non-key fields from drRow and
	''' writes the generated key into the row's ID field, so the caller's row object is changed in
	''' place.
	''' </summary>
	Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDbDISCOUNTTYPE.clsDrDISCOUNTTYPE)
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "INSERT INTO [DISCOUNTTYPE] ([fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage]) VALUES (@fldDiscountTypeDescription, @fldDiscountTypeActive, @fldDiscountTypePercentage)"
				Using scConn As New SqlConnection(modGlobals.g_strConnectionString)
					scConn.Open()
					Using scCommand As New SqlCommand(strSQL, scConn)
						scCommand.CommandTimeout = 5
						scCommand.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountTypeDescription)
						scCommand.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountTypeActive)
						' Row values go to the parameters as they are, without the
						' Nothing-to-DBNull mapping the argument overloads use. Whatever the row
						' yields for a missing percentage is sent unchanged.
						scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = drRow(FieldNamefldDiscountTypePercentage)
						scCommand.ExecuteNonQuery()
					End Using
					Using scIdentity As New SqlCommand("SELECT @@Identity", scConn)
						scIdentity.CommandTimeout = 5
						' The @@Identity scalar is stored as ExecuteScalar returns it, not passed
						' through CLng as in the argument overloads. The ID field receives the
						' server's numeric value.
						drRow(FieldNamefldDiscountTypeID) = scIdentity.ExecuteScalar()
					End Using
					scConn.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbDISCOUNTTYPE.InsertAutoKeys: Error inserting record to table ""DISCOUNTTYPE"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Row-based explicit-key insert: all four values, including the ID, come from drRow, and the
	''' row itself is not modified.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal drRow As clsDbDISCOUNTTYPE.clsDrDISCOUNTTYPE)
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "INSERT INTO [DISCOUNTTYPE] ([fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage]) VALUES (@fldDiscountTypeID, @fldDiscountTypeDescription, @fldDiscountTypeActive, @fldDiscountTypePercentage)"
				Using scConn As New SqlConnection(modGlobals.g_strConnectionString)
					scConn.Open()
					Using scCommand As New SqlCommand(strSQL, scConn)
						scCommand.CommandTimeout = 5
						' The row's ID value is sent as BigInt, and the same identity-column rule
						' as in the explicit-key Insert applies.
						scCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountTypeID)
						scCommand.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountTypeDescription)
						scCommand.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountTypeActive)
						scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = drRow(FieldNamefldDiscountTypePercentage)
						scCommand.ExecuteNonQuery()
					End Using
					scConn.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbDISCOUNTTYPE.Insert: Error inserting record to table ""DISCOUNTTYPE"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Uses a connection the caller owns. It must already be open, because this method neither
	''' opens, closes nor disposes it.
	''' </summary>
	Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal strfldDiscountTypeDescription As String, ByVal blnfldDiscountTypeActive As Boolean, ByVal decfldDiscountTypePercentage As Decimal?) As Long
		Using objTrace As New modPerformance.TraceObject()
			Dim lngNewID As Long
			Try
				Dim strSQL As String = "INSERT INTO [DISCOUNTTYPE] ([fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage]) VALUES (@fldDiscountTypeDescription, @fldDiscountTypeActive, @fldDiscountTypePercentage)"
				' Only the command is in a Using, so the connection stays open for the caller's
				' next call.
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = strfldDiscountTypeDescription
					scCommand.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = blnfldDiscountTypeActive
					If Not decfldDiscountTypePercentage.HasValue Then
						scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = decfldDiscountTypePercentage
					End If
					scCommand.ExecuteNonQuery()
				End Using
				' Reuses scConnection, the same session that ran the INSERT, which is what lets
				' @@Identity return this row's key.
				Using scIdentity As New SqlCommand("SELECT @@Identity", scConnection)
					scIdentity.CommandTimeout = 5
					lngNewID = CLng(scIdentity.ExecuteScalar())
				End Using
			Catch ex As System.Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbDISCOUNTTYPE.Insert: Error inserting record to table ""DISCOUNTTYPE"": " & ex.Message, ex)
			End Try
			Return lngNewID
		End Using
	End Function

	''' <summary>
	''' Explicit-key insert on the caller's connection. Because the caller's session is used, an
	''' IDENTITY_INSERT setting the caller made on that connection applies to this INSERT.
	''' </summary>
	Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal lngfldDiscountTypeID As Long, ByVal strfldDiscountTypeDescription As String, ByVal blnfldDiscountTypeActive As Boolean, ByVal decfldDiscountTypePercentage As Decimal?)
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "INSERT INTO [DISCOUNTTYPE] ([fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage]) VALUES (@fldDiscountTypeID, @fldDiscountTypeDescription, @fldDiscountTypeActive, @fldDiscountTypePercentage)"
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
					scCommand.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = strfldDiscountTypeDescription
					scCommand.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = blnfldDiscountTypeActive
					If Not decfldDiscountTypePercentage.HasValue Then
						scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = decfldDiscountTypePercentage
					End If
					' Only one statement runs, and the caller's connection is left open
					' afterwards.
					scCommand.ExecuteNonQuery()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbDISCOUNTTYPE.Insert: Error inserting record to table ""DISCOUNTTYPE"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Row auto-key insert on the caller's connection. The generated key is written back into
	''' drRow, and the connection stays open.
	''' </summary>
	Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDbDISCOUNTTYPE.clsDrDISCOUNTTYPE)
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "INSERT INTO [DISCOUNTTYPE] ([fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage]) VALUES (@fldDiscountTypeDescription, @fldDiscountTypeActive, @fldDiscountTypePercentage)"
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountTypeDescription)
					scCommand.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountTypeActive)
					scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = drRow(FieldNamefldDiscountTypePercentage)
					scCommand.ExecuteNonQuery()
				End Using
				Using scIdentity As New SqlCommand("SELECT @@Identity", scConnection)
					scIdentity.CommandTimeout = 5
					' Stored unconverted into the row's ID field, as in the connection-owning
					' InsertAutoKeys.
					drRow(FieldNamefldDiscountTypeID) = scIdentity.ExecuteScalar()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbDISCOUNTTYPE.InsertAutoKeys: Error inserting record to table ""DISCOUNTTYPE"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Row explicit-key insert on the caller's connection. Nothing is read back, and drRow is only
	''' read.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDbDISCOUNTTYPE.clsDrDISCOUNTTYPE)
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "INSERT INTO [DISCOUNTTYPE] ([fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage]) VALUES (@fldDiscountTypeID, @fldDiscountTypeDescription, @fldDiscountTypeActive, @fldDiscountTypePercentage)"
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountTypeID)
					scCommand.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountTypeDescription)
					scCommand.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountTypeActive)
					' The percentage is sent exactly as stored in the row, with no null mapping.
					scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = drRow(FieldNamefldDiscountTypePercentage)
					scCommand.ExecuteNonQuery()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbDISCOUNTTYPE.Insert: Error inserting record to table ""DISCOUNTTYPE"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Runs the insert inside the caller's transaction. SqlCommand refuses to execute on a
	''' connection with a pending local transaction unless its Transaction is set, so both commands
	''' here receive stTransaction.
	''' </summary>
	Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldDiscountTypeDescription As String, ByVal blnfldDiscountTypeActive As Boolean, ByVal decfldDiscountTypePercentage As Decimal?) As Long
		Using objTrace As New modPerformance.TraceObject()
			Dim lngNewID As Long
			Try
				Dim strSQL As String = "INSERT INTO [DISCOUNTTYPE] ([fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage]) VALUES (@fldDiscountTypeDescription, @fldDiscountTypeActive, @fldDiscountTypePercentage)"
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = strfldDiscountTypeDescription
					scCommand.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = blnfldDiscountTypeActive
					If Not decfldDiscountTypePercentage.HasValue Then
						scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = decfldDiscountTypePercentage
					End If
					scCommand.ExecuteNonQuery()
				End Using
				' Enlisted in the same transaction so it may run on this connection and reads the
				' identity produced by the INSERT just above.
				Using scIdentity As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
					scIdentity.CommandTimeout = 5
					' The key is returned at once, but the row exists only if the caller later
					' commits. After a rollback, the ID refers to no row.
					lngNewID = CLng(scIdentity.ExecuteScalar())
				End Using
			Catch ex As System.Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbDISCOUNTTYPE.Insert: Error inserting record to table ""DISCOUNTTYPE"": " & ex.Message, ex)
			End Try
			Return lngNewID
		End Using
	End Function

	''' <summary>
	''' Explicit-key insert inside the caller's transaction. Commit or rollback is left entirely to
	''' the caller.
	''' </summary>
	Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldDiscountTypeID As Long, ByVal strfldDiscountTypeDescription As String, ByVal blnfldDiscountTypeActive As Boolean, ByVal decfldDiscountTypePercentage As Decimal?)
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "INSERT INTO [DISCOUNTTYPE] ([fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage]) VALUES (@fldDiscountTypeID, @fldDiscountTypeDescription, @fldDiscountTypeActive, @fldDiscountTypePercentage)"
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
					scCommand.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = strfldDiscountTypeDescription
					scCommand.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = blnfldDiscountTypeActive
					If Not decfldDiscountTypePercentage.HasValue Then
						scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = decfldDiscountTypePercentage
					End If
					' Any failure here leaves the transaction for the caller to roll back. This
					' method only wraps and rethrows.
					scCommand.ExecuteNonQuery()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbDISCOUNTTYPE.Insert: Error inserting record to table ""DISCOUNTTYPE"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Row auto-key insert inside the caller's transaction.
	''' </summary>
	Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDbDISCOUNTTYPE.clsDrDISCOUNTTYPE)
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "INSERT INTO [DISCOUNTTYPE] ([fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage]) VALUES (@fldDiscountTypeDescription, @fldDiscountTypeActive, @fldDiscountTypePercentage)"
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountTypeDescription)
					scCommand.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountTypeActive)
					scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = drRow(FieldNamefldDiscountTypePercentage)
					scCommand.ExecuteNonQuery()
				End Using
				Using scIdentity As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
					scIdentity.CommandTimeout = 5
					' The key written into drRow stays in the row object even if the caller later
					' rolls back, so the caller must discard or reset the row in that case.
					drRow(FieldNamefldDiscountTypeID) = scIdentity.ExecuteScalar()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbDISCOUNTTYPE.InsertAutoKeys: Error inserting record to table ""DISCOUNTTYPE"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Row explicit-key insert inside the caller's transaction. All four values come from drRow,
	''' and nothing is read back.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDbDISCOUNTTYPE.clsDrDISCOUNTTYPE)
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "INSERT INTO [DISCOUNTTYPE] ([fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage]) VALUES (@fldDiscountTypeID, @fldDiscountTypeDescription, @fldDiscountTypeActive, @fldDiscountTypePercentage)"
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountTypeID)
					scCommand.Parameters.Add("@fldDiscountTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountTypeDescription)
					scCommand.Parameters.Add("@fldDiscountTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountTypeActive)
					' Row values go to the parameters unchanged, as in the other row-based
					' overloads.
					scCommand.Parameters.Add("@fldDiscountTypePercentage", SqlDbType.Money).Value = drRow(FieldNamefldDiscountTypePercentage)
					scCommand.ExecuteNonQuery()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				' The message names Insert, so log searches for failures from this method must use
				' that text.
				Throw New ApplicationException("clsDbDISCOUNTTYPE.Insert: Error inserting record to table ""DISCOUNTTYPE"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

End Class
