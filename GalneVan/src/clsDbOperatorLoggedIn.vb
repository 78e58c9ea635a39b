Option Strict On
Option Explicit On
Option Infer Off

Partial Public NotInheritable Class clsDbOperatorLoggedIn
	''' <summary>
	''' Field name "OperatorCode" from table "OperatorLoggedIn", column "OperatorCode".
	''' </summary>
	''' <remarks>Primary key</remarks>
	Public Const FieldNameOperatorCode As String = "OperatorCode"
	''' <summary>
	''' Data type of field [OperatorLoggedIn].[OperatorCode].
	''' </summary>
	Public Const FieldTypeOperatorCode As SqlDbType = SqlDbType.SmallInt
	''' <summary>
	''' Field name "Register" from table "OperatorLoggedIn", column "Register".
	''' </summary>
	''' <remarks>Primary key</remarks>
	Public Const FieldNameRegister As String = "Register"
	''' <summary>
	''' Data type of field [OperatorLoggedIn].[Register].
	''' </summary>
	Public Const FieldTypeRegister As SqlDbType = SqlDbType.NVarChar
	''' <summary>
	''' Field name "LastSeenUTC" from table "OperatorLoggedIn", column "LastSeenUTC".
	''' </summary>
	Public Const FieldNameLastSeenUTC As String = "LastSeenUTC"
	''' <summary>
	''' Data type of field [OperatorLoggedIn].[LastSeenUTC].
	''' </summary>
	Public Const FieldTypeLastSeenUTC As SqlDbType = SqlDbType.DateTime2

#Region " Insert methods "

	' INSERT METHODS

	''' <summary>
	''' Create a record in the database and supply all values except Identity fields.
	''' </summary>
	''' <param name="shtOperatorCode">
	''' Value for field "OperatorCode" (Primary key), for new record
	''' </param>
	''' <param name="strRegister">
	''' Value for field "Register" (Primary key), for new record
	''' </param>
	''' <param name="dtLastSeenUTC">
	''' Value for field "LastSeenUTC" (not null), for new record
	''' </param>
Friend Shared Sub Insert(ByVal shtOperatorCode As Int16, _
	ByVal strRegister As String, _
	ByVal dtLastSeenUTC As Date)
' Insert new record
	Using objTrace As TraceObject = New TraceObject
	  Try
		' The command timeout set below is 60 seconds, twice the SqlClient default of 30.
		Const cstrSQL As String = "INSERT INTO [OperatorLoggedIn] ([OperatorCode], [Register], [LastSeenUTC]) " & _
		"VALUES (@OperatorCode, @Register, @LastSeenUTC)"
		' Create connection
		Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
			' Open the connection
			scConnection.Open()
			' Create command
			Using scCommand As New SqlClient.SqlCommand(cstrSQL, scConnection)
				' Set command timeout
				scCommand.CommandTimeout = 60
				' Add parameters
				scCommand.Parameters.Add("@" & FieldNameOperatorCode, FieldTypeOperatorCode).Value = shtOperatorCode
				' A Nothing register is not sent as NULL. SqlClient treats a parameter whose Value
				' is Nothing as not supplied, so the command fails.
				scCommand.Parameters.Add("@" & FieldNameRegister, FieldTypeRegister).Value = strRegister
				' Stored as given with no time zone conversion, so callers must pass a UTC time.
				' DateTime2 accepts the whole Date range, including the default 0001-01-01.
				scCommand.Parameters.Add("@" & FieldNameLastSeenUTC, FieldTypeLastSeenUTC).Value = dtLastSeenUTC
				' Execute query
				scCommand.ExecuteNonQuery()
			End Using
			' This call runs only after a successful execute. On failure the Using block still
			' closes the connection.
			scConnection.Close()
		End Using
	  Catch Ex As System.Threading.ThreadAbortException
	    ' Caught ahead of the general handler, so a thread abort is logged and rethrown unchanged
	    ' with its stack. Without this handler it would be wrapped in ApplicationException.
	    objTrace.Exception(Ex)
	    ' A bare Throw keeps the original stack trace.
	    Throw
	  Catch Ex As Exception
		objTrace.Exception(Ex)
		' Every other failure reaches the caller as ApplicationException with the original as
		' InnerException. This includes a key violation on OperatorCode and Register, and a
		' command that passes the 60-second timeout.
		Throw New ApplicationException("clsDbOperatorLoggedIn.Insert: Error inserting record to table ""OperatorLoggedIn"": " & Ex.Message, Ex)
	  End Try
	End Using
End Sub

''' <summary>
	''' Create a record in the database and supply all values except Identity field
	''' </summary>
	''' <param name="drRow">
	''' Record to be inserted, as an Data Row object
	''' </param>
	''' <remarks>
	''' Data row must have the following values supplied:
	''' [OperatorCode] - Value for field "OperatorCode" (Primary key), for new record
	''' [Register] - Value for field "Register" (Primary key), for new record
	''' [LastSeenUTC] - Value for field "LastSeenUTC" (not null), for new record
	''' </remarks>
Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrOperatorLoggedIn)
' Insert new record
	Using objTrace As TraceObject = New TraceObject
	  Try
		Const cstrSQL As String = "INSERT INTO [OperatorLoggedIn] ([OperatorCode], [Register], [LastSeenUTC]) " & _
		"VALUES (@OperatorCode, @Register, @LastSeenUTC)"
		' Create connection
		Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
			' Open the connection
			scConnection.Open()
			' Create command
			Using scCommand As New SqlClient.SqlCommand(cstrSQL, scConnection)
				' Set command timeout
				scCommand.CommandTimeout = 60
				' Add parameters
				scCommand.Parameters.Add("@" & FieldNameOperatorCode, FieldTypeOperatorCode).Value = drRow.Item(FieldNameOperatorCode)
				' Values are read through the shared field-name constants, so the typed row's
				' columns must carry those names. A DBNull value is sent as NULL.
				scCommand.Parameters.Add("@" & FieldNameRegister, FieldTypeRegister).Value = drRow.Item(FieldNameRegister)
				' A DBNull LastSeenUTC reaches the server as NULL, which the not-null column
				' rejects.
				scCommand.Parameters.Add("@" & FieldNameLastSeenUTC, FieldTypeLastSeenUTC).Value = drRow.Item(FieldNameLastSeenUTC)
				' Execute query
				scCommand.ExecuteNonQuery()
			End Using
			scConnection.Close()
		End Using
	  Catch Ex As System.Threading.ThreadAbortException
	    objTrace.Exception(Ex)
	    Throw
	  Catch Ex As Exception
		objTrace.Exception(Ex)
		Throw New ApplicationException("clsDbOperatorLoggedIn.Insert: Error inserting record to table ""OperatorLoggedIn"": " & Ex.Message, Ex)
	  End Try
	End Using
End Sub

''' <summary>
''' Create a record in the database and supply all values except Identity fields.
''' </summary>
''' <param name="scConnection">
''' Connection to use
''' </param>
''' <param name="shtOperatorCode">
''' Value for field "OperatorCode" (Primary key), for new record
''' </param>
''' <param name="strRegister">
''' Value for field "Register" (Primary key), for new record
''' </param>
''' <param name="dtLastSeenUTC">
''' Value for field "LastSeenUTC" (not null), for new record
''' </param>
Friend Shared Sub Insert(ByVal scConnection As SqlClient.SqlConnection, _
	ByVal shtOperatorCode As Int16, _
	ByVal strRegister As String, _
	ByVal dtLastSeenUTC As Date)
' Insert new record
	Using objTrace As TraceObject = New TraceObject
	  ' The caller owns scConnection. It must already be open, and it is neither opened nor closed
	  ' here. If the connection has a pending local transaction, use the overload that takes it,
	  ' because SqlClient refuses to run a command without it.
	  Try
		Const cstrSQL As String = "INSERT INTO [OperatorLoggedIn] ([OperatorCode], [Register], [LastSeenUTC]) " & _
		"VALUES (@OperatorCode, @Register, @LastSeenUTC)"
		' Create command
		Using scCommand As New SqlClient.SqlCommand(cstrSQL, scConnection)
			' Set command timeout
			scCommand.CommandTimeout = 60
			' Add parameters
			scCommand.Parameters.Add("@" & FieldNameOperatorCode, FieldTypeOperatorCode).Value = shtOperatorCode
			' The same Nothing rule applies: a missing register makes SqlClient report the
			' parameter as not supplied.
			scCommand.Parameters.Add("@" & FieldNameRegister, FieldTypeRegister).Value = strRegister
			scCommand.Parameters.Add("@" & FieldNameLastSeenUTC, FieldTypeLastSeenUTC).Value = dtLastSeenUTC
			' Execute query
			scCommand.ExecuteNonQuery()
		End Using
	  Catch Ex As System.Threading.ThreadAbortException
	    objTrace.Exception(Ex)
	    Throw
	  Catch Ex As Exception
		' The wrapped exception also covers a closed or broken caller connection.
		objTrace.Exception(Ex)
		Throw New ApplicationException("clsDbOperatorLoggedIn.Insert: Error inserting record to table ""OperatorLoggedIn"": " & Ex.Message, Ex)
	  End Try
	End Using
End Sub

''' <summary>
	''' Create a record in the database and supply all values except Identity field
	''' </summary>
	''' <param name="scConnection">
	''' Connection to use
	''' </param>
	''' <param name="drRow">
	''' Record to be inserted, as an Data Row object
	''' </param>
	''' <remarks>
	''' Data row must have the following values supplied:
	''' [OperatorCode] - Value for field "OperatorCode" (Primary key), for new record
	''' [Register] - Value for field "Register" (Primary key), for new record
	''' [LastSeenUTC] - Value for field "LastSeenUTC" (not null), for new record
	''' </remarks>
Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlClient.SqlConnection, _
  ByVal drRow As clsDrOperatorLoggedIn)
' Insert new record
	Using objTrace As TraceObject = New TraceObject
	  ' Same ownership rule as above: the connection must be open, and it is left open on return.
	  Try
		Const cstrSQL As String = "INSERT INTO [OperatorLoggedIn] ([OperatorCode], [Register], [LastSeenUTC]) " & _
		"VALUES (@OperatorCode, @Register, @LastSeenUTC)"
		' Create command
		Using scCommand As New SqlClient.SqlCommand(cstrSQL, scConnection)
			' Set command timeout
			scCommand.CommandTimeout = 60
			' Add parameters
			scCommand.Parameters.Add("@" & FieldNameOperatorCode, FieldTypeOperatorCode).Value = drRow.Item(FieldNameOperatorCode)
			' Row values are passed as Object. They are converted to the declared SqlDbType when
			' the command executes, not at this point.
			scCommand.Parameters.Add("@" & FieldNameRegister, FieldTypeRegister).Value = drRow.Item(FieldNameRegister)
			scCommand.Parameters.Add("@" & FieldNameLastSeenUTC, FieldTypeLastSeenUTC).Value = drRow.Item(FieldNameLastSeenUTC)
			' Execute query
			scCommand.ExecuteNonQuery()
		End Using
	  Catch Ex As System.Threading.ThreadAbortException
	    objTrace.Exception(Ex)
	    Throw
	  Catch Ex As Exception
		' Failures inside a caller-owned connection are wrapped the same way. The connection is
		' left in whatever state the failure put it in.
		objTrace.Exception(Ex)
		Throw New ApplicationException("clsDbOperatorLoggedIn.Insert: Error inserting record to table ""OperatorLoggedIn"": " & Ex.Message, Ex)
	  End Try
	End Using
End Sub

''' <summary>
''' Create a record in the database and supply all values except Identity fields.
''' </summary>
''' <param name="scConnection">
''' Connection to use
''' </param>
''' <param name="stTransaction">
''' Transaction to use
''' </param>
''' <param name="shtOperatorCode">
''' Value for field "OperatorCode" (Primary key), for new record
''' </param>
''' <param name="strRegister">
''' Value for field "Register" (Primary key), for new record
''' </param>
''' <param name="dtLastSeenUTC">
''' Value for field "LastSeenUTC" (not null), for new record
''' </param>
Friend Shared Sub Insert(ByVal scConnection As SqlClient.SqlConnection, _
  ByVal stTransaction As SqlClient.SqlTransaction, _
	ByVal shtOperatorCode As Int16, _
	ByVal strRegister As String, _
	ByVal dtLastSeenUTC As Date)
' Insert new record
	Using objTrace As TraceObject = New TraceObject
	  ' stTransaction must be the pending transaction of scConnection. The insert commits or rolls
	  ' back with it, and the caller remains responsible for both.
	  Try
		Const cstrSQL As String = "INSERT INTO [OperatorLoggedIn] ([OperatorCode], [Register], [LastSeenUTC]) " & _
		"VALUES (@OperatorCode, @Register, @LastSeenUTC)"
		' Create command
		Using scCommand As New SqlClient.SqlCommand(cstrSQL, scConnection, stTransaction)
			' Set command timeout
			scCommand.CommandTimeout = 60
			' Add parameters
			scCommand.Parameters.Add("@" & FieldNameOperatorCode, FieldTypeOperatorCode).Value = shtOperatorCode
			' Register is sent as NVarChar with no size set, so its length follows the value
			' passed.
			scCommand.Parameters.Add("@" & FieldNameRegister, FieldTypeRegister).Value = strRegister
			scCommand.Parameters.Add("@" & FieldNameLastSeenUTC, FieldTypeLastSeenUTC).Value = dtLastSeenUTC
			' Execute query
			scCommand.ExecuteNonQuery()
		End Using
	  Catch Ex As System.Threading.ThreadAbortException
	    objTrace.Exception(Ex)
	    Throw
	  Catch Ex As Exception
		' After this exception, whether to roll back stTransaction is up to the caller.
		objTrace.Exception(Ex)
		Throw New ApplicationException("clsDbOperatorLoggedIn.Insert: Error inserting record to table ""OperatorLoggedIn"": " & Ex.Message, Ex)
	  End Try
	End Using
End Sub

''' <summary>
	''' Create a record in the database and supply all values except Identity field
	''' </summary>
	''' <param name="scConnection">
	''' Connection to use
	''' </param>
	''' <param name="stTransaction">
	''' Transaction to use
	''' </param>
	''' <param name="drRow">
	''' Record to be inserted, as an Data Row object
	''' </param>
	''' <remarks>
	''' Data row must have the following values supplied:
	''' [OperatorCode] - Value for field "OperatorCode" (Primary key), for new record
	''' [Register] - Value for field "Register" (Primary key), for new record
	''' [LastSeenUTC] - Value for field "LastSeenUTC" (not null), for new record
	''' </remarks>
Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlClient.SqlConnection, _
  ByVal stTransaction As SqlClient.SqlTransaction, _
  ByVal drRow As clsDrOperatorLoggedIn)
' Insert new record
	Using objTrace As TraceObject = New TraceObject
	  ' Runs inside the caller's transaction, so a failure here leaves the commit or rollback
	  ' decision to the caller.
	  Try
		Const cstrSQL As String = "INSERT INTO [OperatorLoggedIn] ([OperatorCode], [Register], [LastSeenUTC]) " & _
		"VALUES (@OperatorCode, @Register, @LastSeenUTC)"
		' Create command
		Using scCommand As New SqlClient.SqlCommand(cstrSQL, scConnection, stTransaction)
			' Set command timeout
			scCommand.CommandTimeout = 60
			' Add parameters
			scCommand.Parameters.Add("@" & FieldNameOperatorCode, FieldTypeOperatorCode).Value = drRow.Item(FieldNameOperatorCode)
			' The row must carry all three values, or the insert fails and the caller's
			' transaction is left to the caller.
			scCommand.Parameters.Add("@" & FieldNameRegister, FieldTypeRegister).Value = drRow.Item(FieldNameRegister)
			scCommand.Parameters.Add("@" & FieldNameLastSeenUTC, FieldTypeLastSeenUTC).Value = drRow.Item(FieldNameLastSeenUTC)
			' Execute query
			scCommand.ExecuteNonQuery()
		End Using
	  Catch Ex As System.Threading.ThreadAbortException
	    objTrace.Exception(Ex)
	    Throw
	  Catch Ex As Exception
		objTrace.Exception(Ex)
		Throw New ApplicationException("clsDbOperatorLoggedIn.Insert: Error inserting record to table ""OperatorLoggedIn"": " & Ex.Message, Ex)
	  End Try
	End Using
End Sub

#End Region

#Region " Update methods "

	' UPDATE METHODS

	''' <summary>
''' Update a record in the database and supply all values except Identity fields.
''' </summary>
''' <param name="shtOperatorCode">
''' Value for field "OperatorCode" (Primary key), new value for record
''' </param>
''' <param name="strRegister">
''' Value for field "Register" (Primary key), new value for record
''' </param>
''' <param name="dtLastSeenUTC">
''' Value for field "LastSeenUTC" (not null), new value for record
''' </param>
	Friend Shared Sub Update(ByVal shtOperatorCode As Int16, _
		ByVal strRegister As String, _
		ByVal dtLastSeenUTC As Date)
	' Update existing record
		Using objTrace As TraceObject = New TraceObject
			Try
			' Sets all three columns, both key fields included, from the supplied values.
			Const cstrSQL As String = "UPDATE [OperatorLoggedIn] SET " & _
			"[OperatorCode] = @OperatorCode, [Register] = @Register, [LastSeenUTC] = @LastSeenUTC " & _
			"WHERE [OperatorCode] = @OperatorCode AND [Register] = @Register"
			' Create connection
			Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
				' Open the connection
				scConnection.Open()
				' Create command
				Using scCommand As New SqlClient.SqlCommand(cstrSQL, scConnection)
					' Set command timeout
					scCommand.CommandTimeout = 60
					' Add parameters
					scCommand.Parameters.Add("@" & FieldNameOperatorCode, FieldTypeOperatorCode).Value = shtOperatorCode
					' A Nothing register fails here as with insert, rather than being stored as
					' NULL.
					scCommand.Parameters.Add("@" & FieldNameRegister, FieldTypeRegister).Value = strRegister
					scCommand.Parameters.Add("@" & FieldNameLastSeenUTC, FieldTypeLastSeenUTC).Value = dtLastSeenUTC
					' Execute query
					scCommand.ExecuteNonQuery()
				End Using
				scConnection.Close()
			End Using
		Catch Ex As System.Threading.ThreadAbortException
			objTrace.Exception(Ex)
			Throw
	  Catch Ex As Exception
			objTrace.Exception(Ex)
			' The original SqlException is kept as InnerException, so its error number stays
			' available to callers.
			Throw New ApplicationException("clsDbOperatorLoggedIn.Update: Error updating record in table ""OperatorLoggedIn"": " & Ex.Message, Ex)
	  End Try
	End Using
End Sub

''' <summary>
	''' Update a record in the database and supply all values except Identity fields.
	''' </summary>
	''' <param name="drRow">
	''' Record to be updated, as an Data Row object
	''' </param>
	''' <remarks>
	''' Data row must have the following values supplied:
	''' [OperatorCode] - Value for field "OperatorCode" (Primary key), new value for record
	''' [Register] - Value for field "Register" (Primary key), new value for record
	''' [LastSeenUTC] - Value for field "LastSeenUTC" (not null), new value for record
	''' </remarks>
	Friend Shared Sub Update(ByVal drRow As clsDrOperatorLoggedIn)
	' Update existing record
		Using objTrace As TraceObject = New TraceObject
			Try
			Const cstrSQL As String = "UPDATE [OperatorLoggedIn] SET " & _
			"[OperatorCode] = @OperatorCode, [Register] = @Register, [LastSeenUTC] = @LastSeenUTC " & _
			"WHERE [OperatorCode] = @OperatorCode AND [Register] = @Register"
			' Create connection
			Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
				' Open the connection
				scConnection.Open()
				' Create command
				Using scCommand As New SqlClient.SqlCommand(cstrSQL, scConnection)
					' Set command timeout
					scCommand.CommandTimeout = 60
					' Add parameters
					scCommand.Parameters.Add("@" & FieldNameOperatorCode, FieldTypeOperatorCode).Value = drRow.Item(FieldNameOperatorCode)
					' Reads the same named columns as InsertManualKeys, so the row must carry all
					' three.
					scCommand.Parameters.Add("@" & FieldNameRegister, FieldTypeRegister).Value = drRow.Item(FieldNameRegister)
					scCommand.Parameters.Add("@" & FieldNameLastSeenUTC, FieldTypeLastSeenUTC).Value = drRow.Item(FieldNameLastSeenUTC)
					' Execute query
					scCommand.ExecuteNonQuery()
				End Using
				scConnection.Close()
			End Using
		Catch Ex As System.Threading.ThreadAbortException
			objTrace.Exception(Ex)
			Throw
	  Catch Ex As Exception
			objTrace.Exception(Ex)
			Throw New ApplicationException("clsDbOperatorLoggedIn.Update: Error updating record in table ""OperatorLoggedIn"": " & Ex.Message, Ex)
	  End Try
	End Using
End Sub

''' <summary>
''' Update a record in the database and supply values for specific fields.
''' </summary>
''' <param name="aspParams">
''' Array of fields to be updated, with SqlParameters containing field names and new values for the records.
''' </param>
Friend Shared Sub Update(ByVal ParamArray aspParams() As SqlClient.SqlParameter)
	Using objTrace As TraceObject = New TraceObject
		Try
			' Generate update statement with parameters from field names
			Dim asColumns As New List(Of String)
			' The same parameter objects are added to the command after this loop. SqlClient
			' throws if one already belongs to another command's parameter collection.
			For Each scParam As System.Data.SqlClient.SqlParameter In aspParams
				' The parameter name doubles as the column name, so it must start with the '@'
				' that the SET clause uses as the placeholder. This exception is raised inside the
				' Try, so the caller receives it wrapped by the general handler below, prefixed
				' with the method name.
				If Not scParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
				' One assignment per parameter, in the order given. For example "@LastSeenUTC"
				' gives "[LastSeenUTC] = @LastSeenUTC". Every leading '@' is trimmed for the
				' column part.
				asColumns.Add("[" & scParam.ParameterName.TrimStart("@"c) & "] = " & scParam.ParameterName)
			Next
			' With an empty parameter array the statement ends at "SET " and the server rejects
			' it. The caller sees that as an ApplicationException.
			Dim strSQL As String = "UPDATE [OperatorLoggedIn] SET " & _
				String.Join(", ", asColumns.ToArray) & ""
			' Create connection
			Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
				' Open the connection
				scConnection.Open()
				' Create command
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					' Set command timeout
					scCommand.CommandTimeout = 60
					' Add parameters
					scCommand.Parameters.AddRange(aspParams)
					' Execute query
					scCommand.ExecuteNonQuery()
				End Using
				scConnection.Close()
			End Using
		Catch Ex As System.Threading.ThreadAbortException
			objTrace.Exception(Ex)
			Throw
		Catch Ex As Exception
			objTrace.Exception(Ex)
			' This also wraps the missing '@' exception raised in the loop above, so the caller
			' sees one exception type either way.
			Throw New ApplicationException("clsDbOperatorLoggedIn.Update: Error updating record in table ""OperatorLoggedIn"": " & Ex.Message, Ex)
		End Try
	End Using
End Sub

''' <summary>
''' Update a record in the database and supply all values except Identity fields.
''' </summary>
''' <param name="scConnection">
''' Connection to use
''' </param>
''' <param name="shtOperatorCode">
''' Value for field "OperatorCode" (Primary key), new value for record
''' </param>
''' <param name="strRegister">
''' Value for field "Register" (Primary key), new value for record
''' </param>
''' <param name="dtLastSeenUTC">
''' Value for field "LastSeenUTC" (not null), new value for record
''' </param>
	Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, _
		ByVal shtOperatorCode As Int16, _
		ByVal strRegister As String, _
		ByVal dtLastSeenUTC As Date)
	' Update existing record
		Using objTrace As TraceObject = New TraceObject
			' The connection is supplied open by the caller and stays open afterwards. It cannot
			' be used while it has a pending transaction; the transaction overload covers that
			' case.
			Try
			Const cstrSQL As String = "UPDATE [OperatorLoggedIn] SET " & _
			"[OperatorCode] = @OperatorCode, [Register] = @Register, [LastSeenUTC] = @LastSeenUTC " & _
			"WHERE [OperatorCode] = @OperatorCode AND [Register] = @Register"
			' Create command
			Using scCommand As New SqlClient.SqlCommand(cstrSQL, scConnection)
				' Set command timeout
				scCommand.CommandTimeout = 60
				' Add parameters
				scCommand.Parameters.Add("@" & FieldNameOperatorCode, FieldTypeOperatorCode).Value = shtOperatorCode
				' The LastSeenUTC value is not converted here; callers pass UTC.
				scCommand.Parameters.Add("@" & FieldNameRegister, FieldTypeRegister).Value = strRegister
				scCommand.Parameters.Add("@" & FieldNameLastSeenUTC, FieldTypeLastSeenUTC).Value = dtLastSeenUTC
				' Execute query
				scCommand.ExecuteNonQuery()
			End Using
			' Update success
		Catch Ex As System.Threading.ThreadAbortException
			objTrace.Exception(Ex)
			Throw
	  Catch Ex As Exception
			objTrace.Exception(Ex)
			Throw New ApplicationException("clsDbOperatorLoggedIn.Update: Error updating record in table ""OperatorLoggedIn"": " & Ex.Message, Ex)
	  End Try
	End Using
End Sub

''' <summary>
	''' Update a record in the database and supply all values except Identity fields.
	''' </summary>
	''' <param name="scConnection">
	''' Connection to use
	''' </param>
	''' <param name="drRow">
	''' Record to be updated, as an Data Row object
	''' </param>
	''' <remarks>
	''' Data row must have the following values supplied:
	''' [OperatorCode] - Value for field "OperatorCode" (Primary key), new value for record
	''' [Register] - Value for field "Register" (Primary key), new value for record
	''' [LastSeenUTC] - Value for field "LastSeenUTC" (not null), new value for record
	''' </remarks>
	Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, _
		ByVal drRow As clsDrOperatorLoggedIn)
	' Update existing record
		Using objTrace As TraceObject = New TraceObject
			Try
			Const cstrSQL As String = "UPDATE [OperatorLoggedIn] SET " & _
			"[OperatorCode] = @OperatorCode, [Register] = @Register, [LastSeenUTC] = @LastSeenUTC " & _
			"WHERE [OperatorCode] = @OperatorCode AND [Register] = @Register"
			' Create command
			Using scCommand As New SqlClient.SqlCommand(cstrSQL, scConnection)
				' Set command timeout
				scCommand.CommandTimeout = 60
				' Add parameters
				scCommand.Parameters.Add("@" & FieldNameOperatorCode, FieldTypeOperatorCode).Value = drRow.Item(FieldNameOperatorCode)
				' A DBNull value in the row is sent as NULL.
				scCommand.Parameters.Add("@" & FieldNameRegister, FieldTypeRegister).Value = drRow.Item(FieldNameRegister)
				scCommand.Parameters.Add("@" & FieldNameLastSeenUTC, FieldTypeLastSeenUTC).Value = drRow.Item(FieldNameLastSeenUTC)
				' Execute query
				scCommand.ExecuteNonQuery()
			End Using
			' Update success
		Catch Ex As System.Threading.ThreadAbortException
			objTrace.Exception(Ex)
			Throw
	  Catch Ex As Exception
			objTrace.Exception(Ex)
			Throw New ApplicationException("clsDbOperatorLoggedIn.Update: Error updating record in table ""OperatorLoggedIn"": " & Ex.Message, Ex)
	  End Try
	End Using
End Sub

''' <summary>
	''' Update a record in the database and supply values for specific fields.
	''' </summary>
	''' <param name="scConnection">
	''' Connection to use
	''' </param>
	''' <param name="aspParams">
	''' Array of fields to be updated, with SqlParameters containing field names and new values for the records.
	''' </param>
	Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, _
		ByVal ParamArray aspParams() As SqlClient.SqlParameter)
	' Update  record
		Using objTrace As TraceObject = New TraceObject
			Try
			' Generate update statement with parameters from field names
			Dim asColumns As New List(Of String)
			For Each scParam As System.Data.SqlClient.SqlParameter In aspParams
				' Same '@' rule as the connection-less overload. The check runs before any command
				' is created on the caller's connection.
				If Not scParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
				asColumns.Add("[" & scParam.ParameterName.TrimStart("@"c) & "] = " & scParam.ParameterName)
			Next
			' An empty parameter array leaves nothing after "SET ", so the statement fails on the
			' server.
			Dim strSQL As String = "UPDATE [OperatorLoggedIn] SET " & _
				String.Join(", ", asColumns.ToArray) & ""
			' Create command
			Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
				' Set command timeout
				scCommand.CommandTimeout = 60
				' Add parameters
				scCommand.Parameters.AddRange(aspParams)
				' Execute query
				scCommand.ExecuteNonQuery()
			End Using
			' Update success
		Catch Ex As System.Threading.ThreadAbortException
			objTrace.Exception(Ex)
			Throw
		Catch Ex As Exception
			objTrace.Exception(Ex)
			' Wrapped like the other overloads. The caller's connection stays open.
			Throw New ApplicationException("clsDbOperatorLoggedIn.Update: Error updating record in table ""OperatorLoggedIn"": " & Ex.Message, Ex)
		End Try
	End Using
End Sub

''' <summary>
''' Update a record in the database and supply all values except Identity fields.
''' </summary>
''' <param name="scConnection">
''' Connection to use
''' </param>
''' <param name="stTransaction">
''' Transaction to use
''' </param>
''' <param name="shtOperatorCode">
''' Value for field "OperatorCode" (Primary key), new value for record
''' </param>
''' <param name="strRegister">
''' Value for field "Register" (Primary key), new value for record
''' </param>
''' <param name="dtLastSeenUTC">
''' Value for field "LastSeenUTC" (not null), new value for record
''' </param>
	Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, _
		ByVal stTransaction As SqlClient.SqlTransaction, _
		ByVal shtOperatorCode As Int16, _
		ByVal strRegister As String, _
		ByVal dtLastSeenUTC As Date)
	' Update existing record
		Using objTrace As TraceObject = New TraceObject
			' The command is enlisted in stTransaction, which must belong to scConnection. Nothing
			' is committed here.
			Try
			Const cstrSQL As String = "UPDATE [OperatorLoggedIn] SET " & _
			"[OperatorCode] = @OperatorCode, [Register] = @Register, [LastSeenUTC] = @LastSeenUTC " & _
			"WHERE [OperatorCode] = @OperatorCode AND [Register] = @Register"
			' Create command
			Using scCommand As New SqlClient.SqlCommand(cstrSQL, scConnection, stTransaction)
				' Set command timeout
				scCommand.CommandTimeout = 60
				' Add parameters
				scCommand.Parameters.Add("@" & FieldNameOperatorCode, FieldTypeOperatorCode).Value = shtOperatorCode
				' Values are bound the same way as in the connection-only overload. Only the
				' transaction differs.
				scCommand.Parameters.Add("@" & FieldNameRegister, FieldTypeRegister).Value = strRegister
				scCommand.Parameters.Add("@" & FieldNameLastSeenUTC, FieldTypeLastSeenUTC).Value = dtLastSeenUTC
				' Execute query
				scCommand.ExecuteNonQuery()
			End Using
			' Update success
		Catch Ex As System.Threading.ThreadAbortException
			objTrace.Exception(Ex)
			Throw
	  Catch Ex As Exception
			objTrace.Exception(Ex)
			Throw New ApplicationException("clsDbOperatorLoggedIn.Update: Error updating record in table ""OperatorLoggedIn"": " & Ex.Message, Ex)
	  End Try
	End Using
End Sub

''' <summary>
	''' Update a record in the database and supply all values except Identity fields.
	''' </summary>
	''' <param name="scConnection">
	''' Connection to use
	''' </param>
	''' <param name="stTransaction">
	''' Transaction to use
	''' </param>
	''' <param name="drRow">
	''' Record to be updated, as an Data Row object
	''' </param>
	''' <remarks>
	''' Data row must have the following values supplied:
	''' [OperatorCode] - Value for field "OperatorCode" (Primary key), new value for record
	''' [Register] - Value for field "Register" (Primary key), new value for record
	''' [LastSeenUTC] - Value for field "LastSeenUTC" (not null), new value for record
	''' </remarks>
	Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, _
		ByVal stTransaction As SqlClient.SqlTransaction, _
		ByVal drRow As clsDrOperatorLoggedIn)
	' Update existing record
		Using objTrace As TraceObject = New TraceObject
			Try
			Const cstrSQL As String = "UPDATE [OperatorLoggedIn] SET " & _
			"[OperatorCode] = @OperatorCode, [Register] = @Register, [LastSeenUTC] = @LastSeenUTC " & _
			"WHERE [OperatorCode] = @OperatorCode AND [Register] = @Register"
			' Create command
			Using scCommand As New SqlClient.SqlCommand(cstrSQL, scConnection, stTransaction)
				' Set command timeout
				scCommand.CommandTimeout = 60
				' Add parameters
				scCommand.Parameters.Add("@" & FieldNameOperatorCode, FieldTypeOperatorCode).Value = drRow.Item(FieldNameOperatorCode)
				' The row values go out inside stTransaction, so they become visible to others
				' only when the caller commits.
				scCommand.Parameters.Add("@" & FieldNameRegister, FieldTypeRegister).Value = drRow.Item(FieldNameRegister)
				scCommand.Parameters.Add("@" & FieldNameLastSeenUTC, FieldTypeLastSeenUTC).Value = drRow.Item(FieldNameLastSeenUTC)
				' Execute query
				scCommand.ExecuteNonQuery()
			End Using
			' Update success
		Catch Ex As System.Threading.ThreadAbortException
			objTrace.Exception(Ex)
			Throw
	  Catch Ex As Exception
			objTrace.Exception(Ex)
			Throw New ApplicationException("clsDbOperatorLoggedIn.Update: Error updating record in table ""OperatorLoggedIn"": " & Ex.Message, Ex)
	  End Try
	End Using
End Sub

''' <summary>
	''' Update a record in the database and supply values for specific fields.
	''' </summary>
	''' <param name="scConnection">
	''' Connection to use
	''' </param>
	''' <param name="stTransaction">
	''' Transaction to use
	''' </param>
	''' <param name="aspParams">
	''' Array of fields to be updated, with SqlParameters containing field names and new values for the records.
	''' </param>
	Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, _
	 ByVal stTransaction As SqlClient.SqlTransaction, _
		ByVal ParamArray aspParams() As SqlClient.SqlParameter)
	' Update  record
		Using objTrace As TraceObject = New TraceObject
			Try
			' Generate update statement with parameters from field names
			Dim asColumns As New List(Of String)
			For Each scParam As System.Data.SqlClient.SqlParameter In aspParams
				' A name without '@' is rejected here, before anything runs inside the caller's
				' transaction.
				If Not scParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
				asColumns.Add("[" & scParam.ParameterName.TrimStart("@"c) & "] = " & scParam.ParameterName)
			Next
			' An empty parameter array gives an incomplete statement. The server error is wrapped
			' below, and the transaction stays with the caller.
			Dim strSQL As String = "UPDATE [OperatorLoggedIn] SET " & _
				String.Join(", ", asColumns.ToArray) & ""
			' Create command
			Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
				' Set command timeout
				scCommand.CommandTimeout = 60
				' Add parameters
				scCommand.Parameters.AddRange(aspParams)
				' Execute query
				scCommand.ExecuteNonQuery()
			End Using
			' Update success
		Catch Ex As System.Threading.ThreadAbortException
			objTrace.Exception(Ex)
			Throw
		Catch Ex As Exception
			objTrace.Exception(Ex)
			' Wrapping does not roll back stTransaction; the caller must do so.
			Throw New ApplicationException("clsDbOperatorLoggedIn.Update: Error updating record in table ""OperatorLoggedIn"": " & Ex.Message, Ex)
		End Try
	End Using
End Sub


#End Region

#Region " Select data methods "

	' SELECT DATA METHODS

#Region " Single record methods "

	''' <summary>
	''' Return a Data Row object populated with data from the first matched record.
	''' </summary>
	''' <returns>
	''' Data Row Object
	''' </returns>
	Friend Shared Function GetDataRow() As clsDrOperatorLoggedIn
	Using objTrace As TraceObject = New TraceObject
	  ' Stays Nothing when the table is empty, so callers get Nothing rather than an exception.
	  Dim drRow As clsDrOperatorLoggedIn = Nothing
	  Try
		' Query to get datatable object
		Const cstrSQL As String = "SELECT [OperatorCode], [Register], [LastSeenUTC] " & _
			"FROM [OperatorLoggedIn]"
		' Create connection
		Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
			' Open the connection
			scConnection.Open()
			' Create command
			Using scCommand As New SqlClient.SqlCommand(cstrSQL, scConnection)
				' Set command timeout
				scCommand.CommandTimeout = 60
				' Execute query
				Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
					' There is no ORDER BY, so which row comes first is up to the server. Every
					' row is loaded, and only Rows(0) is kept.
					Using dtResults As New clsDtOperatorLoggedIn
						' Populate data table
						sdaAdapter.Fill(dtResults)
						' Check we have a record
						If dtResults.Rows.Count > 0 Then
							' Retrieve data row
							drRow = DirectCast(dtResults.Rows(0), clsDrOperatorLoggedIn)
						End If
					End Using
				End Using
			End Using
			scConnection.Close()
		End Using
	  Catch Ex As System.Threading.ThreadAbortException
	    objTrace.Exception(Ex)
	    Throw
	  Catch Ex As Exception
		objTrace.Exception(Ex)
		' Reached only when the query or fill fails. An empty table is not an error and returns
		' Nothing instead.
		Throw New ApplicationException("clsDbOperatorLoggedIn.GetDataRow: Error retrieving data from table ""OperatorLoggedIn"": " & Ex.Message, Ex)
	  End Try
		' Return record
		Return drRow
		End Using
End Function


#End Region

#End Region

End Class
