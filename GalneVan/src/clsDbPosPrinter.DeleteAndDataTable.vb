Partial Public NotInheritable Class clsDbPosPrinter

#Region " Delete Methods "

	''' <summary>
	''' Deletes row(s) from the table "PosPrinter"
	''' </summary>
	''' <param name="aspParams">The column(s) to select by</param>
	Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlClient.SqlParameter)
		' Opens and closes its own connection, so this delete runs outside any caller's
		' transaction. Use the overloads that take a connection to join one.
		Using oTrace As New modPerformance.TraceObject
			Try
				' Declare local variables
				Dim strSql As String
				Dim spParam As SqlClient.SqlParameter
				' Create the WHERE statement from the parameters
				Dim astrWhere As New List(Of String)
				' Create the SQL query
				strSql = "DELETE FROM [PosPrinter]"
				' Open a connection to the database
				Using sqlConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
					' Open the connection
					sqlConnection.Open()
					' Add each parameter to the WHERE statement
					For Each spParam In aspParams
						' Make sure the parameter name is valid
						If Not spParam.ParameterName.StartsWith("@") Then
							' This is thrown inside the Try, so callers receive it wrapped in the
							' ApplicationException built by the catch below.
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
						End If
						' Add to the WHERE statement
						astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					Next
					' If we have a where clause, add it to the SQL statement
					If astrWhere.Count > 0 Then
						' With no parameters the WHERE clause is left off and every row in
						' PosPrinter is deleted. Each parameter becomes one equality test, joined
						' by AND. The column name is taken from the parameter name, so @Name and
						' @Active give "[Name] = @Name AND [Active] = @Active".
						strSql &= " WHERE " & Join(astrWhere.ToArray, " AND ")
					End If
					' Instantiate a new command
					Using sqlCommand As New SqlClient.SqlCommand(strSql, sqlConnection)
						' Set the timeout
						sqlCommand.CommandTimeout = 60
						' Add the Parameters
						sqlCommand.Parameters.AddRange(aspParams)
						' Execute the update SQL
						sqlCommand.ExecuteNonQuery()
					End Using
					' Close the connection
					sqlConnection.Close()
				End Using
			Catch oExcept As Threading.ThreadAbortException
				' Leave Thread.Abort() exceptions alone
				oTrace.Exception(oExcept)
				' Rethrown without wrapping. A ThreadAbortException is raised again at the end of
				' any catch block anyway, so wrapping it would not stop the abort.
				Throw
			Catch oExcept As Exception
				' Store the error
				oTrace.Exception(oExcept)
				' Throw an error
				Throw New ApplicationException("clsDbPosPrinter.Delete: " & _
					 "Error deleting data from table ""PosPrinter"": " & _
					 oExcept.Message, oExcept)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Deletes row(s) from the table "PosPrinter"
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, _
							 ByVal guidPosPrinterID As Guid)
		' The caller owns scConnection: it must already be open, and it is neither opened nor
		' closed here. If the connection has a pending transaction, use the overload that takes
		' the transaction, since SqlCommand will not run on such a connection unless the command
		' is assigned to that transaction.
		Using oTrace As New modPerformance.TraceObject
			Try
				' Create the SQL query
				Dim strSql As String = _
					 "DELETE FROM [PosPrinter] " & _
					 "WHERE [PosPrinterID] = @PosPrinterID"
				' Instantiate a new command
				Using sqlCommand As New SqlClient.SqlCommand(strSql, scConnection)
					' Set the timeout
					sqlCommand.CommandTimeout = 60
					' Add the parameters
					sqlCommand.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)
					' Execute the update SQL
					sqlCommand.ExecuteNonQuery()
				End Using
			Catch oExcept As Threading.ThreadAbortException
				' Leave Thread.Abort() exceptions alone
				oTrace.Exception(oExcept)
				Throw
			Catch oExcept As Exception
				' Store the error
				oTrace.Exception(oExcept)
				' Throw an error
				Throw New ApplicationException("clsDbPosPrinter.Delete: " & _
					 "Error deleting data from table ""PosPrinter"": " & _
					 oExcept.Message, oExcept)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Deletes row(s) from the table "PosPrinter"
	''' </summary>
	''' <param name="aspParams">The column(s) to select by</param>
	Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, _
						     ByVal ParamArray aspParams() As SqlClient.SqlParameter)
		' The caller owns scConnection, which must already be open and is left open afterwards.
		' The parameter objects are added to this command's collection. A SqlParameter can belong
		' to only one collection, so the same instances cannot be passed to another command
		' afterwards.
		Using oTrace As New modPerformance.TraceObject
			Try
				' Declare local variables
				Dim strSql As String
				Dim spParam As SqlClient.SqlParameter
				' Create the WHERE statement from the parameters
				Dim astrWhere As New List(Of String)
				' Create the SQL query
				strSql = "DELETE FROM [PosPrinter]"
				' Add each parameter to the WHERE statement
				For Each spParam In aspParams
					' Make sure the parameter name is valid
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Add to the WHERE statement
					astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				' If we have a where clause, add it to the SQL statement
				If astrWhere.Count > 0 Then
					' As in the self-connecting overload, passing no parameters deletes every row
					' in the table.
					strSql &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If
				' Instantiate a new command
				Using sqlCommand As New SqlClient.SqlCommand(strSql, scConnection)
					' Set the timeout
					sqlCommand.CommandTimeout = 60
					' Add the Parameters
					sqlCommand.Parameters.AddRange(aspParams)
					' Execute the update SQL
					sqlCommand.ExecuteNonQuery()
				End Using
			Catch oExcept As Threading.ThreadAbortException
				' Leave Thread.Abort() exceptions alone
				oTrace.Exception(oExcept)
				Throw
			Catch oExcept As Exception
				' Store the error
				oTrace.Exception(oExcept)
				' Throw an error
				Throw New ApplicationException("clsDbPosPrinter.Delete: " & _
					 "Error deleting data from table ""PosPrinter"": " & _
					 oExcept.Message, oExcept)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Deletes row(s) from the table "PosPrinter"
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, _
							   ByVal stTransaction As SqlClient.SqlTransaction, _
							   ByVal guidPosPrinterID As Guid)
		' Runs inside stTransaction, so the delete is undone if the caller rolls back. Committing
		' or rolling back, and closing the connection, are left to the caller.
		Using oTrace As New modPerformance.TraceObject
			Try
				' Create the SQL query
				Dim strSql As String = _
					 "DELETE FROM [PosPrinter] " & _
					 "WHERE [PosPrinterID] = @PosPrinterID"
				' Instantiate a new command
				Using sqlCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
					' Set the timeout
					sqlCommand.CommandTimeout = 60
					' Add the parameters
					sqlCommand.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)
					' Execute the update SQL
					sqlCommand.ExecuteNonQuery()
				End Using
			Catch oExcept As Threading.ThreadAbortException
				' Leave Thread.Abort() exceptions alone
				oTrace.Exception(oExcept)
				Throw
			Catch oExcept As Exception
				' Store the error
				oTrace.Exception(oExcept)
				' Throw an error
				Throw New ApplicationException("clsDbPosPrinter.Delete: " & _
					 "Error deleting data from table ""PosPrinter"": " & _
					 oExcept.Message, oExcept)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Deletes row(s) from the table "PosPrinter"
	''' </summary>
	''' <param name="aspParams">The column(s) to select by</param>
	Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, _
							 ByVal stTransaction As SqlClient.SqlTransaction, _
							 ByVal ParamArray aspParams() As SqlClient.SqlParameter)
		' Same parameter rules as the other ParamArray overloads, run inside stTransaction. The
		' parameter instances stay attached to this command and cannot be reused in another one.
		Using oTrace As New modPerformance.TraceObject
			Try
				' Declare local variables
				Dim strSql As String
				Dim spParam As SqlClient.SqlParameter
				' Create the WHERE statement from the parameters
				Dim astrWhere As New List(Of String)
				' Create the SQL query
				strSql = "DELETE FROM [PosPrinter]"
				' Add each parameter to the WHERE statement
				For Each spParam In aspParams
					' Make sure the parameter name is valid
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Add to the WHERE statement
					astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				' If we have a where clause, add it to the SQL statement
				If astrWhere.Count > 0 Then
					' Passing no parameters deletes every row in the table, inside the caller's
					' transaction.
					strSql &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If
				' Instantiate a new command
				Using sqlCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
					' Set the timeout
					sqlCommand.CommandTimeout = 60
					' Add the Parameters
					sqlCommand.Parameters.AddRange(aspParams)
					' Execute the update SQL
					sqlCommand.ExecuteNonQuery()
				End Using
			Catch oExcept As Threading.ThreadAbortException
				' Leave Thread.Abort() exceptions alone
				oTrace.Exception(oExcept)
				Throw
			Catch oExcept As Exception
				' Store the error
				oTrace.Exception(oExcept)
				' Throw an error
				Throw New ApplicationException("clsDbPosPrinter.Delete: " & _
					 "Error deleting data from table ""PosPrinter"": " & _
					 oExcept.Message, oExcept)
			End Try
		End Using
	End Sub

#End Region

#Region " Helper Methods "

	''' <summary>
	''' Filters rows already held in dtTable through DataTable.Select and reads nothing from the
	''' database. Because the values go into a filter expression rather than being bound, each one
	''' is written out as a literal according to its type. With no parameters the filter is empty,
	''' so every row matches.
	''' </summary>
	Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtPosPrinter, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbPosPrinter.clsDrPosPrinter
		' Start a performance trace
		Using oTrace As New modPerformance.TraceObject
			Dim astrWhere As New List(Of String)
			Dim drResults() As clsDbPosPrinter.clsDrPosPrinter
			Try
				' The String test must stay ahead of IsNumeric, because IsNumeric("42") is True.
				' Otherwise a string value of "42" would be written unquoted as 42. Single quotes
				' are doubled, so O'Brien becomes 'O''Brien'. Dates and numbers use the invariant
				' culture, so 12.5 is written as 12.5 whatever the machine's decimal separator is.
				Dim spParam As SqlClient.SqlParameter
				' Create the WHERE statement from the parameters
				For Each spParam In aspParams
					' Make sure the parameter name is valid
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					' Handle variable parameter types
					If TypeOf spParam.Value Is String Then
						' If the value is a string, we'll need to wrap it in single quotes
						astrWhere.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
					ElseIf TypeOf spParam.Value Is Boolean Then
						' Use the True or False constant rather than -1 or 0
						astrWhere.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
					ElseIf TypeOf spParam.Value Is Date Then
						' Dates must be wrapped in #
						astrWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, _
							 spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
					ElseIf IsNumeric(spParam.Value) Then
						' Numeric values can be validated a bit further, which allows us to include
						' them less quotes
						astrWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, _
							 spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
					ElseIf TypeOf spParam.Value Is Guid Then
						' GUID keys need single quotes
						astrWhere.Add(spParam.ParameterName.Substring(1) & " = " & "'" & spParam.Value.ToString & "'")
					Else
						' A DBNull value ends up here, so these helpers cannot filter for null. A
						' value of Nothing fails earlier, on GetType, with a
						' NullReferenceException that the catch below wraps.
						Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
					End If
				Next

				' Perform the search
				drResults = dtTable.Select(String.Join(" AND ", astrWhere.ToArray))
				' Check the results
				If drResults Is Nothing OrElse drResults.Length = 0 Then
					' When no row matches, the result is Nothing rather than an exception.
					Return Nothing
				Else
					' Only the first match is returned, and any further matches are ignored.
					Return drResults(0)
				End If
			Catch oExcept As Threading.ThreadAbortException
				' Leave Thread.Abort() exceptions alone
				Throw
			Catch oExcept As Exception
				' Store the error
				oTrace.Exception(oExcept)
				' Throw an error
				Throw New ApplicationException("clsDbPosPrinter.LookupDataRowFromTable: " & _
					 "Error filtering data in table ""PosPrinter"": " & _
					 oExcept.Message, oExcept)
			End Try
		End Using
	End Function
	''' <summary>
	''' Uses the same filter rules as LookupDataRowFromTable. The result is a new table holding
	''' copies of the matching rows. It is empty rather than Nothing when nothing matches.
	''' </summary>
	Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtPosPrinter, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosPrinter
		' Start a performance trace
		Using oTrace As New modPerformance.TraceObject
			Dim astrWhere As New List(Of String)
			Dim spParam As SqlClient.SqlParameter
			Dim drResults() As clsDbPosPrinter.clsDrPosPrinter
			Dim drResult As clsDbPosPrinter.clsDrPosPrinter
			Dim dtTableReturn As clsDtPosPrinter
			Try
				dtTableReturn = New clsDtPosPrinter
				' Create the WHERE statement from the parameters
				For Each spParam In aspParams
					' Make sure the parameter name is valid
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					' Handle variable parameter types
					If TypeOf spParam.Value Is String Then
						' If the value is a string, we'll need to wrap it in single quotes
						astrWhere.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
					ElseIf TypeOf spParam.Value Is Boolean Then
						' Use the True or False constant rather than -1 or 0
						astrWhere.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
					ElseIf TypeOf spParam.Value Is Date Then
						' Dates must be wrapped in #
						astrWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, _
							 spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
					ElseIf IsNumeric(spParam.Value) Then
						' Numeric values can be validated a bit further, which allows us to include
						' them less quotes
						astrWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, _
							 spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
					ElseIf TypeOf spParam.Value Is Guid Then
						' GUID keys need single quotes
						astrWhere.Add(spParam.ParameterName.Substring(1) & " = " & "'" & spParam.Value.ToString & "'")
					Else
						Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
					End If
				Next

				' Perform the search
				drResults = dtTable.Select(String.Join(" AND ", astrWhere.ToArray))
				' Copy the rows to the returning datatable
				If drResults IsNot Nothing Then
					' Iterate through and import each row.
					For Each drResult In drResults
						' ImportRow copies the values and the row state into the new table.
						' dtTable keeps its own rows unchanged.
						dtTableReturn.ImportRow(drResult)
					Next
				End If
			Catch oExcept As Threading.ThreadAbortException
				' Leave Thread.Abort() exceptions alone
				Throw
			Catch oExcept As Exception
				' Store the error
				oTrace.Exception(oExcept)
				' Throw an error
				Throw New ApplicationException("clsDbPosPrinter.LookupDataTableFromTable: " & _
					 "Error filtering data in table ""PosPrinter"": " & _
					 oExcept.Message, oExcept)
			End Try

			' Return the DataTable
			Return dtTableReturn
		End Using
	End Function

#End Region

#Region " Parameter Creation Methods "

	''' <summary>Creates a new SQL parameter from the parameter PosPrinterID</summary>
	''' <param name="guidPosPrinterID">The value of the parameter</param>
	''' <returns>System.Data.SqlClient.SqlParameter</returns>
	Friend Shared Function ParamPosPrinterID(ByVal guidPosPrinterID As Guid) As SqlClient.SqlParameter
		Return New SqlClient.SqlParameter With {.ParameterName = "@PosPrinterID", .SqlDbType = SqlDbType.UniqueIdentifier, .Value = guidPosPrinterID}
	End Function
	''' <summary>Creates a new SQL parameter from the parameter Name</summary>
	''' <param name="strName">The value of the parameter</param>
	''' <returns>System.Data.SqlClient.SqlParameter</returns>
	Friend Shared Function ParamName(ByVal strName As String) As SqlClient.SqlParameter
		Return New SqlClient.SqlParameter With {.ParameterName = "@Name", .SqlDbType = SqlDbType.NVarChar, .Value = strName}
	End Function
	''' <summary>Creates a new SQL parameter from the parameter Name.  Used when performing LIKE statements in SQL.</summary>
	''' <param name="strName">The value of the parameter</param>
	''' <returns>System.Data.SqlClient.SqlParameter</returns>
	Friend Shared Function LikeParamName(ByVal strName As String) As SqlClient.SqlParameter
		' Each "[", "%" and "_" is wrapped in brackets so that it matches literally; for example,
		' "50%" becomes "%50[%]%". A strName of Nothing throws a NullReferenceException on Replace. This uses
		' the same name, @Name, as ParamName, so the Delete builders above would compare with =
		' against the pattern. It only works as a pattern where the SQL uses LIKE.
		Return New SqlClient.SqlParameter With {.ParameterName = "@Name", .SqlDbType = SqlDbType.NVarChar, .Value = "%" & strName.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
	End Function
	''' <summary>Creates a new SQL parameter from the parameter ReceiptName</summary>
	''' <param name="strReceiptName">The value of the parameter</param>
	''' <returns>System.Data.SqlClient.SqlParameter</returns>
	Friend Shared Function ParamReceiptName(ByVal strReceiptName As String) As SqlClient.SqlParameter
		Return New SqlClient.SqlParameter With {.ParameterName = "@ReceiptName", .SqlDbType = SqlDbType.VarChar, .Value = strReceiptName}
	End Function
	''' <summary>Creates a new SQL parameter from the parameter ReceiptName.  Used when performing LIKE statements in SQL.</summary>
	''' <param name="strReceiptName">The value of the parameter</param>
	''' <returns>System.Data.SqlClient.SqlParameter</returns>
	Friend Shared Function LikeParamReceiptName(ByVal strReceiptName As String) As SqlClient.SqlParameter
		' Same escaping and Nothing behaviour as LikeParamName. The name @ReceiptName matches
		' ParamReceiptName, so it acts as a pattern only where the SQL uses LIKE.
		Return New SqlClient.SqlParameter With {.ParameterName = "@ReceiptName", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strReceiptName.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
	End Function
	''' <summary>Creates a new SQL parameter from the parameter Device</summary>
	''' <param name="strDevice">The value of the parameter</param>
	''' <returns>System.Data.SqlClient.SqlParameter</returns>
	Friend Shared Function ParamDevice(ByVal strDevice As String) As SqlClient.SqlParameter
		Return New SqlClient.SqlParameter With {.ParameterName = "@Device", .SqlDbType = SqlDbType.NVarChar, .Value = strDevice}
	End Function
	''' <summary>Creates a new SQL parameter from the parameter Device.  Used when performing LIKE statements in SQL.</summary>
	''' <param name="strDevice">The value of the parameter</param>
	''' <returns>System.Data.SqlClient.SqlParameter</returns>
	Friend Shared Function LikeParamDevice(ByVal strDevice As String) As SqlClient.SqlParameter
		' Same escaping and Nothing behaviour as LikeParamName. The name @Device matches
		' ParamDevice, so it acts as a pattern only where the SQL uses LIKE.
		Return New SqlClient.SqlParameter With {.ParameterName = "@Device", .SqlDbType = SqlDbType.NVarChar, .Value = "%" & strDevice.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
	End Function
	''' <summary>Creates a new SQL parameter from the parameter PrinterType</summary>
	''' <param name="intPrinterType">The value of the parameter</param>
	''' <returns>System.Data.SqlClient.SqlParameter</returns>
	Friend Shared Function ParamPrinterType(ByVal intPrinterType As Integer) As SqlClient.SqlParameter
		Return New SqlClient.SqlParameter With {.ParameterName = "@PrinterType", .SqlDbType = SqlDbType.Int, .Value = intPrinterType}
	End Function
	''' <summary>Creates a new SQL parameter from the parameter WidthChars</summary>
	''' <param name="intWidthChars">The value of the parameter</param>
	''' <returns>System.Data.SqlClient.SqlParameter</returns>
	Friend Shared Function ParamWidthChars(ByVal intWidthChars As Integer) As SqlClient.SqlParameter
		Return New SqlClient.SqlParameter With {.ParameterName = "@WidthChars", .SqlDbType = SqlDbType.Int, .Value = intWidthChars}
	End Function
	''' <summary>Creates a new SQL parameter from the parameter FontSize</summary>
	''' <param name="dblFontSize">The value of the parameter</param>
	''' <returns>System.Data.SqlClient.SqlParameter</returns>
	Friend Shared Function ParamFontSize(ByVal dblFontSize As Double) As SqlClient.SqlParameter
		Return New SqlClient.SqlParameter With {.ParameterName = "@FontSize", .SqlDbType = SqlDbType.Float, .Value = dblFontSize}
	End Function
	''' <summary>Creates a new SQL parameter from the parameter CutDots</summary>
	''' <param name="intCutDots">The value of the parameter</param>
	''' <returns>System.Data.SqlClient.SqlParameter</returns>
	Friend Shared Function ParamCutDots(ByVal intCutDots As Integer) As SqlClient.SqlParameter
		Return New SqlClient.SqlParameter With {.ParameterName = "@CutDots", .SqlDbType = SqlDbType.Int, .Value = intCutDots}
	End Function
	''' <summary>Creates a new SQL parameter from the parameter Active</summary>
	''' <param name="blnActive">The value of the parameter</param>
	''' <returns>System.Data.SqlClient.SqlParameter</returns>
	Friend Shared Function ParamActive(ByVal blnActive As Boolean) As SqlClient.SqlParameter
		Return New SqlClient.SqlParameter With {.ParameterName = "@Active", .SqlDbType = SqlDbType.Bit, .Value = blnActive}
	End Function

#End Region

	''' <summary>
	''' Represents the strongly named DataTable class.
	''' </summary>
	''' <remarks>Used for object binding</remarks>
	Partial Public Class clsDtPosPrinter
		Inherits TypedTableBase(Of clsDrPosPrinter)

#Region " Class Member Declarations "
		Private m_dcPosPrinterID, m_dcName, m_dcReceiptName, m_dcDevice, m_dcPrinterType, m_dcWidthChars, m_dcFontSize, m_dcCutDots, m_dcActive As DataColumn
#End Region

#Region " Column Access Properties "
		''' <summary>Gets the PosPrinterID column.</summary>
		Public ReadOnly Property PosPrinterIDColumn() As Data.DataColumn
			Get
				Return m_dcPosPrinterID
			End Get
		End Property
		''' <summary>Gets the Name column.</summary>
		Public ReadOnly Property NameColumn() As Data.DataColumn
			Get
				Return m_dcName
			End Get
		End Property
		''' <summary>Gets the ReceiptName column.</summary>
		Public ReadOnly Property ReceiptNameColumn() As Data.DataColumn
			Get
				Return m_dcReceiptName
			End Get
		End Property
		''' <summary>Gets the Device column.</summary>
		Public ReadOnly Property DeviceColumn() As Data.DataColumn
			Get
				Return m_dcDevice
			End Get
		End Property
		''' <summary>Gets the PrinterType column.</summary>
		Public ReadOnly Property PrinterTypeColumn() As Data.DataColumn
			Get
				Return m_dcPrinterType
			End Get
		End Property
		''' <summary>Gets the WidthChars column.</summary>
		Public ReadOnly Property WidthCharsColumn() As Data.DataColumn
			Get
				Return m_dcWidthChars
			End Get
		End Property
		''' <summary>Gets the FontSize column.</summary>
		Public ReadOnly Property FontSizeColumn() As Data.DataColumn
			Get
				Return m_dcFontSize
			End Get
		End Property
		''' <summary>Gets the CutDots column.</summary>
		Public ReadOnly Property CutDotsColumn() As Data.DataColumn
			Get
				Return m_dcCutDots
			End Get
		End Property
		''' <summary>Gets the Active column.</summary>
		Public ReadOnly Property ActiveColumn() As Data.DataColumn
			Get
				Return m_dcActive
			End Get
		End Property
#End Region

#Region " Constructors "
		''' <summary>Initialize a new instance of the clsDtPosPrinter class.</summary>
		Public Sub New()
			MyBase.New()
			Me.TableName = "PosPrinter"
			Me.BeginInit()
			Me.InitClass()
			Me.EndInit()
		End Sub
		''' <summary>Initialize a new instance of the clsDtPosPrinter class.</summary>
		Friend Sub New(ByVal table As DataTable)
			MyBase.New()
			Me.TableName = table.TableName
			' table.DataSet must not be Nothing, or these comparisons throw a
			' NullReferenceException. A setting is copied only where the table differs from its
			' DataSet.
			If table.CaseSensitive <> table.DataSet.CaseSensitive Then Me.CaseSensitive = table.CaseSensitive
			If table.Locale.ToString <> table.DataSet.Locale.ToString Then Me.Locale = table.Locale
			If table.Namespace <> table.DataSet.Namespace Then Me.Namespace = table.Namespace
			Me.Prefix = table.Prefix
			Me.MinimumCapacity = table.MinimumCapacity
		End Sub
		''' <summary>Initialize a new instance of the clsDtPosPrinter class.</summary>
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
						  ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
			Me.InitVars()
		End Sub
#End Region

#Region " Row Modified Event Handlers "

		''' <summary>Occurs when a PosPrinter record is changing</summary>
		Public Event PosPrinterRowChanging As PosPrinterRowChangeEventHandler
		''' <summary>Occurs when a PosPrinter record has changed</summary>
		Public Event PosPrinterRowChanged As PosPrinterRowChangeEventHandler
		''' <summary>Occurs when a PosPrinter record is being deleted</summary>
		Public Event PosPrinterRowDeleting As PosPrinterRowChangeEventHandler
		''' <summary>Occurs when a PosPrinter record has been deleted</summary>
		Public Event PosPrinterRowDeleted As PosPrinterRowChangeEventHandler

#End Region

#Region " Add Methods "

		Public Sub AddPosPrinterRow(ByVal row As clsDrPosPrinter)
			Me.Rows.Add(row)
		End Sub
		Public Function AddPosPrinterRow(ByVal PosPrinterID As System.Guid, ByVal Name As String, ByVal ReceiptName As String, ByVal Device As String, ByVal PrinterType As Integer, ByVal WidthChars As Integer, ByVal FontSize As Double, ByVal CutDots As Integer, ByVal Active As Boolean) As clsDrPosPrinter
			Dim rowPosPrinterRow As clsDrPosPrinter = DirectCast(Me.NewRow, clsDrPosPrinter)
			' ItemArray assigns values by position, so this order must match the table's column
			' order.
			Dim columnValuesArray() As Object = New Object() {PosPrinterID, Name, ReceiptName, Device, PrinterType, WidthChars, FontSize, CutDots, Active}
			rowPosPrinterRow.ItemArray = columnValuesArray
			Me.Rows.Add(rowPosPrinterRow)
			Return rowPosPrinterRow
		End Function

#End Region

#Region " Clone "

		Public Overrides Function Clone() As DataTable
			Dim dtClone As clsDtPosPrinter = DirectCast(MyBase.Clone(), clsDtPosPrinter)
			' MyBase.Clone builds the copy through CreateInstance and copies the schema. InitVars
			' then runs on the copy before it is returned.
			dtClone.InitVars()
			Return dtClone
		End Function

#End Region

#Region " CreateInstance "
		Protected Overrides Function CreateInstance() As DataTable
			' Base DataTable routines such as Clone create their copies through this method. It
			' must return clsDtPosPrinter for the DirectCast in Clone to succeed.
			Return New clsDtPosPrinter
		End Function
#End Region

#Region " Properties "
		''' <summary>Gets the number of rows contained in this table.</summary>
		Public ReadOnly Property Count() As Integer
			Get
				Return Me.Rows.Count
			End Get
		End Property

		''' <summary>Gets a clsDrPosPrinter at the specified index.</summary>
		Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrPosPrinter
			Get
				' Throws an IndexOutOfRangeException for an index outside 0 to Count - 1.
				Return DirectCast(Me.Rows(index), clsDrPosPrinter)
			End Get
		End Property
#End Region

	End Class

End Class
