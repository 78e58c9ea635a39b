' Inserts one row into the PosOnSpecial table through overloads that differ in where the
' connection comes from and where the values come from. Overloads without a connection argument
' open and close their own connection from modGlobals.g_strConnectionString. Overloads that take a
' SqlConnection use the caller's connection, which must already be open, and leave it open; those
' that also take a SqlTransaction enlist every command in that transaction. Values come either
' from typed arguments, where a date of Nothing is sent as DBNull, or from a clsDrPosOnSpecial row
' indexed by the field-name constants. Variants without an ID let the database assign one and read
' it back with SELECT @@Identity on the same connection. Every call runs inside a TraceObject that
' records the exception, rethrows thread aborts as they are, and wraps any other error in an
' ApplicationException.
Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbPosOnSpecial

	''' <summary>
	''' Column names paired with their SQL types. The row-based methods index drRow with the name
	''' constants. The commands state their parameter types inline, so changing a column's type also
	''' means editing each Parameters.Add call.
	''' </summary>
	Public Const FieldNameID As String = "ID"
	Public Const FieldTypeID As SqlDbType = SqlDbType.Int
	Public Const FieldNameProductCode As String = "ProductCode"
	Public Const FieldTypeProductCode As SqlDbType = SqlDbType.VarChar
	Public Const FieldNameDateStart As String = "DateStart"
	Public Const FieldTypeDateStart As SqlDbType = SqlDbType.Date
	Public Const FieldNameDateEnd As String = "DateEnd"
	Public Const FieldTypeDateEnd As SqlDbType = SqlDbType.Date
	Public Const FieldNamePriceIncTax As String = "PriceIncTax"
	Public Const FieldTypePriceIncTax As SqlDbType = SqlDbType.[Decimal]
	Public Const FieldNameEnabled As String = "Enabled"
	Public Const FieldTypeEnabled As SqlDbType = SqlDbType.Bit
	Public Const FieldNameIsDeleted As String = "IsDeleted"
	Public Const FieldTypeIsDeleted As SqlDbType = SqlDbType.Bit

	Friend Shared Function Insert(ByVal strProductCode As String, ByVal dtDateStart As DateTime?, ByVal dtDateEnd As DateTime?, ByVal decPriceIncTax As Decimal, ByVal blnEnabled As Boolean, ByVal blnIsDeleted As Boolean) As Integer
		Using objTrace As New modPerformance.TraceObject()
			Dim intNewID As Integer
			Try
				' [ID] is left out of the column list so the database supplies it. The other
				' overloads write it explicitly.
				Dim strSql As String = "INSERT INTO [PosOnSpecial] ([ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted]) VALUES (@ProductCode, @DateStart, @DateEnd, @PriceIncTax, @Enabled, @IsDeleted)"
				Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSql, scConnection)
						' Each command gets a 60-second limit, and the identity query below sets
						' its own. A timeout surfaces as a SqlException, which the general catch
						' wraps.
						scCommand.CommandTimeout = 60
						scCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
						' A parameter whose Value is Nothing is treated by SqlClient as not
						' supplied and fails the statement, so a missing date must be sent as
						' DBNull.Value to store SQL NULL. For example, dtDateStart = Nothing with
						' dtDateEnd set stores NULL in DateStart and the end date in DateEnd.
						If Not dtDateStart.HasValue Then
							scCommand.Parameters.Add("@DateStart", SqlDbType.Date).Value = DBNull.Value
						Else
							' SqlDbType.Date carries only the calendar day, so any time of day on
							' the argument is dropped. A value at 14:30 is stored as just that
							' day.
							scCommand.Parameters.Add("@DateStart", SqlDbType.Date).Value = dtDateStart
						End If
						If Not dtDateEnd.HasValue Then
							scCommand.Parameters.Add("@DateEnd", SqlDbType.Date).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@DateEnd", SqlDbType.Date).Value = dtDateEnd
						End If
						scCommand.Parameters.Add("@PriceIncTax", SqlDbType.Decimal).Value = decPriceIncTax
						scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
						scCommand.Parameters.Add("@IsDeleted", SqlDbType.Bit).Value = blnIsDeleted
						scCommand.ExecuteNonQuery()
					End Using
					' @@Identity returns the last identity value generated in this session,
					' including one generated by a trigger that the insert fires. It is therefore
					' read straight after the insert, on the same open connection.
					Using scIdentity As New SqlCommand("SELECT @@Identity", scConnection)
						scIdentity.CommandTimeout = 60
						' @@Identity comes back as a numeric value, and CInt narrows it to
						' Integer. If no identity was generated, the scalar is DBNull and CInt
						' throws; the general catch below wraps that error.
						intNewID = CInt(scIdentity.ExecuteScalar())
					End Using
					scConnection.Close()
				End Using
			Catch ex As ThreadAbortException
				' This catch must stay ahead of the general one. Otherwise a thread abort would be
				' wrapped in an ApplicationException instead of being rethrown with its own type.
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				' The original exception is kept as InnerException, and its message is added to
				' the text so the SQL error reaches the caller.
				Throw New ApplicationException("clsDbPosOnSpecial.Insert: Error inserting record to table ""PosOnSpecial"": " & ex.Message, ex)
			End Try
			' intNewID is declared outside the Try so it is still in scope here. This line runs
			' only when the Try finished without throwing.
			Return intNewID
		End Using
	End Function

	''' <summary>
	''' Writes a caller-chosen ID in the same statement. If [ID] is an identity column, SQL Server
	''' accepts an explicit value only while IDENTITY_INSERT is ON for the table in that session,
	''' and nothing in this method turns it on.
	''' </summary>
	Friend Shared Sub Insert(ByVal intID As Integer, ByVal strProductCode As String, ByVal dtDateStart As DateTime?, ByVal dtDateEnd As DateTime?, ByVal decPriceIncTax As Decimal, ByVal blnEnabled As Boolean, ByVal blnIsDeleted As Boolean)
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSql As String = "INSERT INTO [PosOnSpecial] ([ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted]) VALUES (@ID, @ProductCode, @DateStart, @DateEnd, @PriceIncTax, @Enabled, @IsDeleted)"
				Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						' A duplicate intID fails the insert when [ID] carries a primary key or
						' unique constraint. The resulting SqlException is wrapped like any other
						' error.
						scCommand.Parameters.Add("@ID", SqlDbType.Int).Value = intID
						scCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
						If Not dtDateStart.HasValue Then
							scCommand.Parameters.Add("@DateStart", SqlDbType.Date).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@DateStart", SqlDbType.Date).Value = dtDateStart
						End If
						If Not dtDateEnd.HasValue Then
							scCommand.Parameters.Add("@DateEnd", SqlDbType.Date).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@DateEnd", SqlDbType.Date).Value = dtDateEnd
						End If
						scCommand.Parameters.Add("@PriceIncTax", SqlDbType.Decimal).Value = decPriceIncTax
						scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
						scCommand.Parameters.Add("@IsDeleted", SqlDbType.Bit).Value = blnIsDeleted
						scCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using
			Catch ex As ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosOnSpecial.Insert: Error inserting record to table ""PosOnSpecial"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Copies the row's column values into the parameters without checking them. A DBNull already
	''' stored in the row passes through as SQL NULL, so there is no HasValue branching here. The
	''' generated ID is written back into the row instead of being returned.
	''' </summary>
	Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDrPosOnSpecial)
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSql As String = "INSERT INTO [PosOnSpecial] ([ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted]) VALUES (@ProductCode, @DateStart, @DateEnd, @PriceIncTax, @Enabled, @IsDeleted)"
				Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						' The row is indexed by the FieldName constants, so these names must match
						' the row's column names exactly or the lookup fails before anything is
						' sent.
						scCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductCode)
						scCommand.Parameters.Add("@DateStart", SqlDbType.Date).Value = drRow(FieldNameDateStart)
						scCommand.Parameters.Add("@DateEnd", SqlDbType.Date).Value = drRow(FieldNameDateEnd)
						scCommand.Parameters.Add("@PriceIncTax", SqlDbType.Decimal).Value = drRow(FieldNamePriceIncTax)
						scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
						scCommand.Parameters.Add("@IsDeleted", SqlDbType.Bit).Value = drRow(FieldNameIsDeleted)
						scCommand.ExecuteNonQuery()
					End Using
					Using scIdentity As New SqlCommand("SELECT @@Identity", scConnection)
						scIdentity.CommandTimeout = 60
						' Stores the raw object that ExecuteScalar returns, with no CInt. Whatever
						' type conversion happens depends on how the row's ID column accepts the
						' value.
						drRow(FieldNameID) = scIdentity.ExecuteScalar()
					End Using
					scConnection.Close()
				End Using
			Catch ex As ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosOnSpecial.InsertAutoKeys: Error inserting record to table ""PosOnSpecial"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Same as InsertAutoKeys, except the ID is taken from the row and written explicitly, and
	''' nothing is read back.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrPosOnSpecial)
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSql As String = "INSERT INTO [PosOnSpecial] ([ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted]) VALUES (@ID, @ProductCode, @DateStart, @DateEnd, @PriceIncTax, @Enabled, @IsDeleted)"
				Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						' The row's ID must already be set. The same identity-insert and
						' uniqueness rules apply here as for the explicit-ID Insert.
						scCommand.Parameters.Add("@ID", SqlDbType.Int).Value = drRow(FieldNameID)
						scCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductCode)
						scCommand.Parameters.Add("@DateStart", SqlDbType.Date).Value = drRow(FieldNameDateStart)
						scCommand.Parameters.Add("@DateEnd", SqlDbType.Date).Value = drRow(FieldNameDateEnd)
						scCommand.Parameters.Add("@PriceIncTax", SqlDbType.Decimal).Value = drRow(FieldNamePriceIncTax)
						scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
						scCommand.Parameters.Add("@IsDeleted", SqlDbType.Bit).Value = drRow(FieldNameIsDeleted)
						scCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using
			Catch ex As ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosOnSpecial.Insert: Error inserting record to table ""PosOnSpecial"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Works on the caller's connection, which must be open. This method neither opens nor closes
	''' it, so one connection can serve many inserts. If that connection has a pending local
	''' transaction, SqlClient rejects these commands because they carry no transaction; use the
	''' SqlTransaction overload in that case.
	''' </summary>
	Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal strProductCode As String, ByVal dtDateStart As DateTime?, ByVal dtDateEnd As DateTime?, ByVal decPriceIncTax As Decimal, ByVal blnEnabled As Boolean, ByVal blnIsDeleted As Boolean) As Integer
		Using objTrace As New modPerformance.TraceObject()
			Dim intNewID As Integer
			Try
				Dim strSql As String = "INSERT INTO [PosOnSpecial] ([ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted]) VALUES (@ProductCode, @DateStart, @DateEnd, @PriceIncTax, @Enabled, @IsDeleted)"
				' No Using wraps the connection here. Disposing the command leaves the caller's
				' connection open after both success and failure.
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
					If Not dtDateStart.HasValue Then
						scCommand.Parameters.Add("@DateStart", SqlDbType.Date).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@DateStart", SqlDbType.Date).Value = dtDateStart
					End If
					If Not dtDateEnd.HasValue Then
						scCommand.Parameters.Add("@DateEnd", SqlDbType.Date).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@DateEnd", SqlDbType.Date).Value = dtDateEnd
					End If
					scCommand.Parameters.Add("@PriceIncTax", SqlDbType.Decimal).Value = decPriceIncTax
					scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
					scCommand.Parameters.Add("@IsDeleted", SqlDbType.Bit).Value = blnIsDeleted
					scCommand.ExecuteNonQuery()
				End Using
				' Reads the identity on the same connection as the insert. An insert made
				' elsewhere on this connection between the two commands would change the value
				' returned.
				Using scIdentity As New SqlCommand("SELECT @@Identity", scConnection)
					scIdentity.CommandTimeout = 60
					intNewID = CInt(scIdentity.ExecuteScalar())
				End Using
			Catch ex As ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosOnSpecial.Insert: Error inserting record to table ""PosOnSpecial"": " & ex.Message, ex)
			End Try
			Return intNewID
		End Using
	End Function

	''' <summary>
	''' Explicit-ID insert on the caller's open connection, without a transaction, which is left
	''' open afterwards.
	''' </summary>
	Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal intID As Integer, ByVal strProductCode As String, ByVal dtDateStart As DateTime?, ByVal dtDateEnd As DateTime?, ByVal decPriceIncTax As Decimal, ByVal blnEnabled As Boolean, ByVal blnIsDeleted As Boolean)
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSql As String = "INSERT INTO [PosOnSpecial] ([ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted]) VALUES (@ID, @ProductCode, @DateStart, @DateEnd, @PriceIncTax, @Enabled, @IsDeleted)"
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@ID", SqlDbType.Int).Value = intID
					scCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
					If Not dtDateStart.HasValue Then
						scCommand.Parameters.Add("@DateStart", SqlDbType.Date).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@DateStart", SqlDbType.Date).Value = dtDateStart
					End If
					If Not dtDateEnd.HasValue Then
						scCommand.Parameters.Add("@DateEnd", SqlDbType.Date).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@DateEnd", SqlDbType.Date).Value = dtDateEnd
					End If
					scCommand.Parameters.Add("@PriceIncTax", SqlDbType.Decimal).Value = decPriceIncTax
					scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
					scCommand.Parameters.Add("@IsDeleted", SqlDbType.Bit).Value = blnIsDeleted
					scCommand.ExecuteNonQuery()
				End Using
			Catch ex As ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosOnSpecial.Insert: Error inserting record to table ""PosOnSpecial"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Row-based auto-key insert on the caller's connection. The generated ID lands in
	''' drRow(FieldNameID) even if the caller later rolls back or abandons the work.
	''' </summary>
	Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPosOnSpecial)
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSql As String = "INSERT INTO [PosOnSpecial] ([ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted]) VALUES (@ProductCode, @DateStart, @DateEnd, @PriceIncTax, @Enabled, @IsDeleted)"
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductCode)
					scCommand.Parameters.Add("@DateStart", SqlDbType.Date).Value = drRow(FieldNameDateStart)
					scCommand.Parameters.Add("@DateEnd", SqlDbType.Date).Value = drRow(FieldNameDateEnd)
					scCommand.Parameters.Add("@PriceIncTax", SqlDbType.Decimal).Value = drRow(FieldNamePriceIncTax)
					scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
					scCommand.Parameters.Add("@IsDeleted", SqlDbType.Bit).Value = drRow(FieldNameIsDeleted)
					scCommand.ExecuteNonQuery()
				End Using
				Using scIdentity As New SqlCommand("SELECT @@Identity", scConnection)
					scIdentity.CommandTimeout = 60
					' As with the self-connecting version, the untyped scalar goes straight into
					' the row.
					drRow(FieldNameID) = scIdentity.ExecuteScalar()
				End Using
			Catch ex As ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosOnSpecial.InsertAutoKeys: Error inserting record to table ""PosOnSpecial"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Row-based insert with the row's own ID, on the caller's open connection. No transaction is
	''' attached.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPosOnSpecial)
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSql As String = "INSERT INTO [PosOnSpecial] ([ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted]) VALUES (@ID, @ProductCode, @DateStart, @DateEnd, @PriceIncTax, @Enabled, @IsDeleted)"
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@ID", SqlDbType.Int).Value = drRow(FieldNameID)
					scCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductCode)
					scCommand.Parameters.Add("@DateStart", SqlDbType.Date).Value = drRow(FieldNameDateStart)
					scCommand.Parameters.Add("@DateEnd", SqlDbType.Date).Value = drRow(FieldNameDateEnd)
					scCommand.Parameters.Add("@PriceIncTax", SqlDbType.Decimal).Value = drRow(FieldNamePriceIncTax)
					scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
					scCommand.Parameters.Add("@IsDeleted", SqlDbType.Bit).Value = drRow(FieldNameIsDeleted)
					scCommand.ExecuteNonQuery()
				End Using
			Catch ex As ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosOnSpecial.Insert: Error inserting record to table ""PosOnSpecial"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Both the insert and the identity query are enlisted in stTransaction, which must belong to
	''' scConnection. The returned ID is valid only if the caller commits; after a rollback the row
	''' is gone, but the number has still been handed out.
	''' </summary>
	Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strProductCode As String, ByVal dtDateStart As DateTime?, ByVal dtDateEnd As DateTime?, ByVal decPriceIncTax As Decimal, ByVal blnEnabled As Boolean, ByVal blnIsDeleted As Boolean) As Integer
		Using objTrace As New modPerformance.TraceObject()
			Dim intNewID As Integer
			Try
				Dim strSql As String = "INSERT INTO [PosOnSpecial] ([ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted]) VALUES (@ProductCode, @DateStart, @DateEnd, @PriceIncTax, @Enabled, @IsDeleted)"
				' A command that runs on a connection with an open transaction must be given that
				' transaction. This is why the transaction is passed to the constructor here and
				' again for the identity query.
				Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
					If Not dtDateStart.HasValue Then
						scCommand.Parameters.Add("@DateStart", SqlDbType.Date).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@DateStart", SqlDbType.Date).Value = dtDateStart
					End If
					If Not dtDateEnd.HasValue Then
						scCommand.Parameters.Add("@DateEnd", SqlDbType.Date).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@DateEnd", SqlDbType.Date).Value = dtDateEnd
					End If
					scCommand.Parameters.Add("@PriceIncTax", SqlDbType.Decimal).Value = decPriceIncTax
					scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
					scCommand.Parameters.Add("@IsDeleted", SqlDbType.Bit).Value = blnIsDeleted
					scCommand.ExecuteNonQuery()
				End Using
				' Runs inside the same transaction and session as the insert, so @@Identity sees
				' the row just added even though it is not yet committed.
				Using scIdentity As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
					scIdentity.CommandTimeout = 60
					' A failure here, as with the insert, is wrapped and rethrown. Rolling back
					' stTransaction is left to the caller.
					intNewID = CInt(scIdentity.ExecuteScalar())
				End Using
			Catch ex As ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosOnSpecial.Insert: Error inserting record to table ""PosOnSpecial"": " & ex.Message, ex)
			End Try
			Return intNewID
		End Using
	End Function

	''' <summary>
	''' Explicit-ID insert inside the caller's transaction. Nothing is read back, and committing or
	''' rolling back is the caller's job.
	''' </summary>
	Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intID As Integer, ByVal strProductCode As String, ByVal dtDateStart As DateTime?, ByVal dtDateEnd As DateTime?, ByVal decPriceIncTax As Decimal, ByVal blnEnabled As Boolean, ByVal blnIsDeleted As Boolean)
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSql As String = "INSERT INTO [PosOnSpecial] ([ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted]) VALUES (@ID, @ProductCode, @DateStart, @DateEnd, @PriceIncTax, @Enabled, @IsDeleted)"
				Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					' intID is written as given. A collision with an existing ID fails only this
					' statement; the caller decides whether the transaction continues.
					scCommand.Parameters.Add("@ID", SqlDbType.Int).Value = intID
					scCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
					If Not dtDateStart.HasValue Then
						scCommand.Parameters.Add("@DateStart", SqlDbType.Date).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@DateStart", SqlDbType.Date).Value = dtDateStart
					End If
					If Not dtDateEnd.HasValue Then
						scCommand.Parameters.Add("@DateEnd", SqlDbType.Date).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@DateEnd", SqlDbType.Date).Value = dtDateEnd
					End If
					scCommand.Parameters.Add("@PriceIncTax", SqlDbType.Decimal).Value = decPriceIncTax
					scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
					scCommand.Parameters.Add("@IsDeleted", SqlDbType.Bit).Value = blnIsDeleted
					scCommand.ExecuteNonQuery()
				End Using
			Catch ex As ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosOnSpecial.Insert: Error inserting record to table ""PosOnSpecial"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

End Class
