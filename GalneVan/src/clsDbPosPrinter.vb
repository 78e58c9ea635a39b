' Writes rows to the PosPrinter table with parameterized INSERT and UPDATE statements. Each
' operation comes in three forms: one opens and closes its own connection from
' g_strConnectionString, one runs on a connection the caller has already opened, and one also
' enlists in the caller's SqlTransaction. Column values arrive either as typed arguments or from a
' clsDrPosPrinter row read through the FieldName constants. Every method runs inside a
' modPerformance.TraceObject and reports failures to it. A ThreadAbortException is rethrown
' unchanged, and any other exception is wrapped in an ApplicationException that keeps the original
' as its inner exception.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosPrinter
	''' <summary>
	''' Each FieldName/FieldType pair describes one PosPrinter column. The row-based methods index
	''' drRow with the FieldName constants, so renaming one changes which row value is read. The
	''' parameters below hard-code their SqlDbType rather than reading the FieldType constants, so a
	''' type change has to be made in both places.
	''' </summary>
	Public Const FieldNamePosPrinterID As String = "PosPrinterID"
	Public Const FieldTypePosPrinterID As SqlDbType = SqlDbType.UniqueIdentifier

	Public Const FieldNameName As String = "Name"
	Public Const FieldTypeName As SqlDbType = SqlDbType.NVarChar

	Public Const FieldNameReceiptName As String = "ReceiptName"
	''' <summary>
	''' ReceiptName is sent as VarChar, non-Unicode, unlike Name and Device, which are NVarChar. Its
	''' text is therefore carried in the server's code page rather than as Unicode.
	''' </summary>
	Public Const FieldTypeReceiptName As SqlDbType = SqlDbType.VarChar

	Public Const FieldNameDevice As String = "Device"
	Public Const FieldTypeDevice As SqlDbType = SqlDbType.NVarChar

	Public Const FieldNamePrinterType As String = "PrinterType"
	Public Const FieldTypePrinterType As SqlDbType = SqlDbType.Int

	Public Const FieldNameWidthChars As String = "WidthChars"
	Public Const FieldTypeWidthChars As SqlDbType = SqlDbType.Int

	Public Const FieldNameFontSize As String = "FontSize"
	''' <summary>
	''' SQL Float is an 8-byte floating-point value, which matches the Double passed in dblFontSize.
	''' </summary>
	Public Const FieldTypeFontSize As SqlDbType = SqlDbType.Float

	Public Const FieldNameCutDots As String = "CutDots"
	Public Const FieldTypeCutDots As SqlDbType = SqlDbType.Int

	Public Const FieldNameActive As String = "Active"
	Public Const FieldTypeActive As SqlDbType = SqlDbType.Bit

#Region "Insert"
	''' <summary>
	''' Opens its own connection and passes no transaction, so the row is committed as soon as the
	''' statement completes. It cannot be rolled back together with other work the caller is doing.
	''' The caller supplies the key, and no ID is generated here.
	''' </summary>
	Friend Shared Sub Insert(ByVal guidPosPrinterID As Guid, ByVal strName As String, ByVal strReceiptName As String, ByVal strDevice As String, ByVal intPrinterType As Integer, ByVal intWidthChars As Integer, ByVal dblFontSize As Double, ByVal intCutDots As Integer, ByVal blnActive As Boolean)
		' The Using block disposes the trace object on every exit path, including both rethrows in
		' the Catch blocks below.
		Using objTraceObject As New modPerformance.TraceObject
			Try
				Const strSQL As String = "INSERT INTO [PosPrinter] ([PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active]) VALUES (@PosPrinterID, @Name, @ReceiptName, @Device, @PrinterType, @WidthChars, @FontSize, @CutDots, @Active)"
				Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
						' The timeout is in seconds. A statement still running after 60 s raises
						' an exception, which reaches the generic Catch and is wrapped like any
						' other failure.
						scCommand.CommandTimeout = 60

						scCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = guidPosPrinterID
						' If a String argument is Nothing, ADO.NET treats the parameter as not
						' supplied, so the server rejects the statement instead of storing NULL.
						scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
						scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
						scCommand.Parameters.Add("@Device", SqlDbType.NVarChar).Value = strDevice
						scCommand.Parameters.Add("@PrinterType", SqlDbType.Int).Value = intPrinterType
						scCommand.Parameters.Add("@WidthChars", SqlDbType.Int).Value = intWidthChars
						scCommand.Parameters.Add("@FontSize", SqlDbType.Float).Value = dblFontSize
						scCommand.Parameters.Add("@CutDots", SqlDbType.Int).Value = intCutDots
						scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive

						scCommand.ExecuteNonQuery()
					End Using
					' Disposal at End Using would also close the connection. When an exception is
					' thrown, only that disposal runs, so the connection is still released.
					scConnection.Close()
				End Using
			Catch exThreadAbortException As System.Threading.ThreadAbortException
				' ThreadAbortException is caught ahead of the general handler so it is only logged
				' and rethrown with its own type. Without this handler it would be wrapped in
				' ApplicationException like any other error.
				objTraceObject.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				objTraceObject.Exception(ex)
				' The message gets the method and table prefixed. The original exception, often a
				' SqlException, stays reachable through InnerException so callers can still
				' inspect the server error.
				Throw New ApplicationException("clsDbPosPrinter.Insert: Error inserting record to table ""PosPrinter"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Same statement as Insert, but every value comes from the row object through its indexer.
	''' Whatever the indexer returns is assigned as the parameter value without conversion here;
	''' ADO.NET converts it to the declared SqlDbType when the command executes.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrPosPrinter)
		Using objTraceObject As New modPerformance.TraceObject
			Try
				Const strSQL As String = "INSERT INTO [PosPrinter] ([PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active]) VALUES (@PosPrinterID, @Name, @ReceiptName, @Device, @PrinterType, @WidthChars, @FontSize, @CutDots, @Active)"
				Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60

						' The key is read from the row like the other columns, so the row must
						' already carry its PosPrinterID before this call.
						scCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosPrinterID)
						scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
						scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = drRow(FieldNameReceiptName)
						scCommand.Parameters.Add("@Device", SqlDbType.NVarChar).Value = drRow(FieldNameDevice)
						scCommand.Parameters.Add("@PrinterType", SqlDbType.Int).Value = drRow(FieldNamePrinterType)
						scCommand.Parameters.Add("@WidthChars", SqlDbType.Int).Value = drRow(FieldNameWidthChars)
						scCommand.Parameters.Add("@FontSize", SqlDbType.Float).Value = drRow(FieldNameFontSize)
						scCommand.Parameters.Add("@CutDots", SqlDbType.Int).Value = drRow(FieldNameCutDots)
						scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)

						scCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbortException As System.Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				objTraceObject.Exception(ex)
				' The message names Insert, so in logs a failure here reads the same as one from
				' the Insert overloads.
				Throw New ApplicationException("clsDbPosPrinter.Insert: Error inserting record to table ""PosPrinter"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Runs on the caller's connection, which must already be open; the method neither opens nor
	''' closes it. No transaction is attached, so if a local transaction is pending on that
	''' connection, SqlCommand refuses to execute and the resulting InvalidOperationException is
	''' wrapped below.
	''' </summary>
	Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal guidPosPrinterID As Guid, ByVal strName As String, ByVal strReceiptName As String, ByVal strDevice As String, ByVal intPrinterType As Integer, ByVal intWidthChars As Integer, ByVal dblFontSize As Double, ByVal intCutDots As Integer, ByVal blnActive As Boolean)
		Using objTraceObject As New modPerformance.TraceObject
			Try
				Const strSQL As String = "INSERT INTO [PosPrinter] ([PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active]) VALUES (@PosPrinterID, @Name, @ReceiptName, @Device, @PrinterType, @WidthChars, @FontSize, @CutDots, @Active)"
				Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = guidPosPrinterID
					scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
					scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
					scCommand.Parameters.Add("@Device", SqlDbType.NVarChar).Value = strDevice
					scCommand.Parameters.Add("@PrinterType", SqlDbType.Int).Value = intPrinterType
					scCommand.Parameters.Add("@WidthChars", SqlDbType.Int).Value = intWidthChars
					scCommand.Parameters.Add("@FontSize", SqlDbType.Float).Value = dblFontSize
					scCommand.Parameters.Add("@CutDots", SqlDbType.Int).Value = intCutDots
					scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive

					' The connection is left open here, unlike the self-contained overload. The
					' caller keeps ownership and can reuse it for further statements.
					scCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbortException As System.Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				objTraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPrinter.Insert: Error inserting record to table ""PosPrinter"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Row-based counterpart of the previous overload, with the same open-connection requirement.
	''' The connection is also left open after the insert.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPosPrinter)
		Using objTraceObject As New modPerformance.TraceObject
			Try
				Const strSQL As String = "INSERT INTO [PosPrinter] ([PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active]) VALUES (@PosPrinterID, @Name, @ReceiptName, @Device, @PrinterType, @WidthChars, @FontSize, @CutDots, @Active)"
				Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosPrinterID)
					scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
					scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = drRow(FieldNameReceiptName)
					scCommand.Parameters.Add("@Device", SqlDbType.NVarChar).Value = drRow(FieldNameDevice)
					scCommand.Parameters.Add("@PrinterType", SqlDbType.Int).Value = drRow(FieldNamePrinterType)
					scCommand.Parameters.Add("@WidthChars", SqlDbType.Int).Value = drRow(FieldNameWidthChars)
					scCommand.Parameters.Add("@FontSize", SqlDbType.Float).Value = drRow(FieldNameFontSize)
					scCommand.Parameters.Add("@CutDots", SqlDbType.Int).Value = drRow(FieldNameCutDots)
					scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)

					scCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbortException As System.Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				objTraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPrinter.Insert: Error inserting record to table ""PosPrinter"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' The command is bound to stTransaction, which must belong to scConnection. The insert then
	''' commits or rolls back with the caller's transaction. When it fails, the method only logs and
	''' rethrows, and rolling back is left to the caller.
	''' </summary>
	Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosPrinterID As Guid, ByVal strName As String, ByVal strReceiptName As String, ByVal strDevice As String, ByVal intPrinterType As Integer, ByVal intWidthChars As Integer, ByVal dblFontSize As Double, ByVal intCutDots As Integer, ByVal blnActive As Boolean)
		Using objTraceObject As New modPerformance.TraceObject
			Try
				Const strSQL As String = "INSERT INTO [PosPrinter] ([PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active]) VALUES (@PosPrinterID, @Name, @ReceiptName, @Device, @PrinterType, @WidthChars, @FontSize, @CutDots, @Active)"
				' Passing the transaction to the command constructor is what lets it run on a
				' connection with a pending transaction; without it, execution would be rejected.
				Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = guidPosPrinterID
					scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
					scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
					scCommand.Parameters.Add("@Device", SqlDbType.NVarChar).Value = strDevice
					scCommand.Parameters.Add("@PrinterType", SqlDbType.Int).Value = intPrinterType
					scCommand.Parameters.Add("@WidthChars", SqlDbType.Int).Value = intWidthChars
					scCommand.Parameters.Add("@FontSize", SqlDbType.Float).Value = dblFontSize
					scCommand.Parameters.Add("@CutDots", SqlDbType.Int).Value = intCutDots
					scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive

					scCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbortException As System.Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				objTraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPrinter.Insert: Error inserting record to table ""PosPrinter"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Transactional, row-based insert. The row supplies every column including the key, and commit
	''' or rollback stays with the caller.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPosPrinter)
		Using objTraceObject As New modPerformance.TraceObject
			Try
				Const strSQL As String = "INSERT INTO [PosPrinter] ([PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active]) VALUES (@PosPrinterID, @Name, @ReceiptName, @Device, @PrinterType, @WidthChars, @FontSize, @CutDots, @Active)"
				Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosPrinterID)
					scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
					scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = drRow(FieldNameReceiptName)
					scCommand.Parameters.Add("@Device", SqlDbType.NVarChar).Value = drRow(FieldNameDevice)
					scCommand.Parameters.Add("@PrinterType", SqlDbType.Int).Value = drRow(FieldNamePrinterType)
					scCommand.Parameters.Add("@WidthChars", SqlDbType.Int).Value = drRow(FieldNameWidthChars)
					scCommand.Parameters.Add("@FontSize", SqlDbType.Float).Value = drRow(FieldNameFontSize)
					scCommand.Parameters.Add("@CutDots", SqlDbType.Int).Value = drRow(FieldNameCutDots)
					scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)

					scCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbortException As System.Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				objTraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPrinter.Insert: Error inserting record to table ""PosPrinter"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

#End Region
#Region "Update"

	''' <summary>
	''' Overwrites all eight non-key columns of the row whose PosPrinterID matches. If no row
	''' matches, ExecuteNonQuery affects 0 rows, and that count is discarded, so the call returns
	''' normally without changing anything.
	''' </summary>
	Friend Shared Sub Update(ByVal guidPosPrinterID As Guid, ByVal strName As String, ByVal strReceiptName As String, ByVal strDevice As String, ByVal intPrinterType As Integer, ByVal intWidthChars As Integer, ByVal dblFontSize As Double, ByVal intCutDots As Integer, ByVal blnActive As Boolean)
		Using objTraceObject As New modPerformance.TraceObject
			Try
				' The key appears only in the WHERE clause, so this statement can never change a
				' printer's ID.
				Const strSQL As String = "UPDATE [PosPrinter] SET [Name] = @Name, [ReceiptName] = @ReceiptName, [Device] = @Device, [PrinterType] = @PrinterType, [WidthChars] = @WidthChars, [FontSize] = @FontSize, [CutDots] = @CutDots, [Active] = @Active WHERE [PosPrinterID] = @PosPrinterID"
				Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60

						scCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = guidPosPrinterID
						scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
						scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
						scCommand.Parameters.Add("@Device", SqlDbType.NVarChar).Value = strDevice
						scCommand.Parameters.Add("@PrinterType", SqlDbType.Int).Value = intPrinterType
						scCommand.Parameters.Add("@WidthChars", SqlDbType.Int).Value = intWidthChars
						scCommand.Parameters.Add("@FontSize", SqlDbType.Float).Value = dblFontSize
						scCommand.Parameters.Add("@CutDots", SqlDbType.Int).Value = intCutDots
						scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive

						scCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbortException As System.Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				objTraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPrinter.Update: Error updating record in table ""PosPrinter"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Full update whose target row is chosen by the PosPrinterID value held in drRow. The other
	''' eight values from the row replace the stored ones.
	''' </summary>
	Friend Shared Sub Update(ByVal drRow As clsDrPosPrinter)
		Using objTraceObject As New modPerformance.TraceObject
			Try
				Const strSQL As String = "UPDATE [PosPrinter] SET [Name] = @Name, [ReceiptName] = @ReceiptName, [Device] = @Device, [PrinterType] = @PrinterType, [WidthChars] = @WidthChars, [FontSize] = @FontSize, [CutDots] = @CutDots, [Active] = @Active WHERE [PosPrinterID] = @PosPrinterID"
				Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60

						scCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosPrinterID)
						scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
						scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = drRow(FieldNameReceiptName)
						scCommand.Parameters.Add("@Device", SqlDbType.NVarChar).Value = drRow(FieldNameDevice)
						scCommand.Parameters.Add("@PrinterType", SqlDbType.Int).Value = drRow(FieldNamePrinterType)
						scCommand.Parameters.Add("@WidthChars", SqlDbType.Int).Value = drRow(FieldNameWidthChars)
						scCommand.Parameters.Add("@FontSize", SqlDbType.Float).Value = drRow(FieldNameFontSize)
						scCommand.Parameters.Add("@CutDots", SqlDbType.Int).Value = drRow(FieldNameCutDots)
						scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)

						scCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbortException As System.Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				objTraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPrinter.Update: Error updating record in table ""PosPrinter"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	Friend Shared Sub Update(ByVal guidPosPrinterID As Guid, ParamArray aspParams() As SqlParameter)
		Using objTraceObject As New modPerformance.TraceObject
			Dim strSQL As String
			' Collects one "[Column] = @Column" fragment per parameter, in the order the
			' parameters were passed.
			Dim lstFields As New List(Of String)
			Try

				For Each spParam As SqlParameter In aspParams
					' The column name is derived by stripping the '@' prefix, so a name without it
					' is rejected before any SQL is built. TrimStart removes every leading '@', so
					' "@@Device" would still yield the column [Device].
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Parameter names become bracketed column names verbatim, so each must match a
					' PosPrinter column exactly; otherwise the server reports an invalid column.
					lstFields.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
				Next spParam

				' With no parameters, lstFields is empty and the statement reads "SET  WHERE",
				' which the server rejects as a syntax error that is then wrapped below.
				strSQL = "UPDATE [PosPrinter] SET " & String.Join(", ", lstFields.ToArray) & " WHERE [PosPrinterID] = @PosPrinterID"

				Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60

						' The key parameter is added by this method. A caller passing its own
						' @PosPrinterID would add a second parameter with the same name, which the
						' server rejects.
						scCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = guidPosPrinterID
						' The caller's SqlParameter objects are added to this command as they are,
						' with the name, type and value they already have. Names are matched to
						' the SQL text by name, so their order does not matter.
						scCommand.Parameters.AddRange(aspParams)

						scCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbortException As System.Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				objTraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPrinter.Update: Error updating record in table ""PosPrinter"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Full update on the caller's already-open connection, without a transaction. As with the
	''' matching Insert overload, a pending local transaction on that connection makes execution
	''' fail, and the connection is left open afterwards.
	''' </summary>
	Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidPosPrinterID As Guid, ByVal strName As String, ByVal strReceiptName As String, ByVal strDevice As String, ByVal intPrinterType As Integer, ByVal intWidthChars As Integer, ByVal dblFontSize As Double, ByVal intCutDots As Integer, ByVal blnActive As Boolean)
		Using objTraceObject As New modPerformance.TraceObject
			Try
				Const strSQL As String = "UPDATE [PosPrinter] SET [Name] = @Name, [ReceiptName] = @ReceiptName, [Device] = @Device, [PrinterType] = @PrinterType, [WidthChars] = @WidthChars, [FontSize] = @FontSize, [CutDots] = @CutDots, [Active] = @Active WHERE [PosPrinterID] = @PosPrinterID"
				Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = guidPosPrinterID
					scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
					scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
					scCommand.Parameters.Add("@Device", SqlDbType.NVarChar).Value = strDevice
					scCommand.Parameters.Add("@PrinterType", SqlDbType.Int).Value = intPrinterType
					scCommand.Parameters.Add("@WidthChars", SqlDbType.Int).Value = intWidthChars
					scCommand.Parameters.Add("@FontSize", SqlDbType.Float).Value = dblFontSize
					scCommand.Parameters.Add("@CutDots", SqlDbType.Int).Value = intCutDots
					scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive

					' The affected-row count is ignored here too, so an unknown PosPrinterID goes
					' unnoticed by the caller.
					scCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbortException As System.Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				objTraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPrinter.Update: Error updating record in table ""PosPrinter"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

#End Region

End Class
