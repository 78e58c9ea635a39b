' Writes rows of the ProductSuppliers table through parameterized INSERT and UPDATE statements.
' There are three families of methods. Connection-less methods open and close their own connection
' from modGlobals.g_strConnectionString. Connection-based methods run on a connection the caller
' has already opened, and some also take a caller's SqlTransaction. Each family either takes the
' column values as separate arguments, turning Nothing into DBNull, or reads them from a
' clsDrProductSuppliers row by the FieldName constants. Every method wraps its work in a
' TraceObject, hands any exception to tObject.Exception, rethrows ThreadAbortException as it is
' and wraps every other exception in an ApplicationException that keeps the original as
' InnerException.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductSuppliers





#Region " Field definitions "

	''' <summary>
	''' Each column has a name constant and a SqlDbType constant. The name constants are the keys
	''' the row-based methods pass to the clsDrProductSuppliers indexer. The SQL text and the
	''' Parameters.Add calls spell the column names and types out literally, so renaming a column
	''' means changing both the constants and those strings.
	''' </summary>
	Public Const FieldNameProductSuppliersID As String = "ProductSuppliersID"
	Public Const FieldTypeProductSuppliersID As SqlDbType = SqlDbType.UniqueIdentifier
	Public Const FieldNamefldProductCode As String = "fldProductCode"
	Public Const FieldTypefldProductCode As SqlDbType = SqlDbType.NVarChar
	Public Const FieldNamefldSupplierCode As String = "fldSupplierCode"
	Public Const FieldTypefldSupplierCode As SqlDbType = SqlDbType.NVarChar
	Public Const FieldNameProductSuppliersOrder As String = "ProductSuppliersOrder"
	''' <summary>
	''' ProductSuppliersOrder is the only integer column here, and it is bound through Nullable(Of
	''' Integer) so that it can be written as NULL.
	''' </summary>
	Public Const FieldTypeProductSuppliersOrder As SqlDbType = SqlDbType.Int
	Public Const FieldNameProductSuppliersCode As String = "ProductSuppliersCode"
	Public Const FieldTypeProductSuppliersCode As SqlDbType = SqlDbType.NVarChar
	Public Const FieldNameProductSuppliersIsActive As String = "ProductSuppliersIsActive"
	Public Const FieldTypeProductSuppliersIsActive As SqlDbType = SqlDbType.Bit

#End Region

	''' <summary>
	''' Every data method below is Shared, so callers never need an instance to insert or update
	''' rows.
	''' </summary>
	Public Sub New()
	End Sub

#Region " Connection-less Method definitions "

	''' <summary>
	''' Opens a connection of its own for this single INSERT. Every string or Nullable argument that
	''' is Nothing is stored as SQL NULL. The key is supplied by the caller, so inserting a Guid
	''' that already exists fails at the server and comes back wrapped in an ApplicationException.
	''' </summary>
	Friend Shared Sub Insert( _
			guidProductSuppliersID As System.Guid, _
			strfldProductCode As String, _
			strfldSupplierCode As String, _
			intProductSuppliersOrder As Nullable(Of Integer), _
			strProductSuppliersCode As String, _
			blnProductSuppliersIsActive As Nullable(Of Boolean))

		' The Using block disposes the TraceObject however the method ends, including after the
		' rethrows in the Catch blocks.
		Using tObject As New TraceObject()

			Try

				' The key column is part of the column list, so the table is expected to take the
				' Guid as given rather than generate its own.
				Dim strSQL As String = "INSERT INTO [ProductSuppliers] ([ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive]) VALUES (@ProductSuppliersID, @fldProductCode, @fldSupplierCode, @ProductSuppliersOrder, @ProductSuppliersCode, @ProductSuppliersIsActive)"

				' Create Instance of Connection and Command Object
				Using scConnection As New System.Data.SqlClient.SqlConnection(modGlobals.g_strConnectionString)

					' Open Connection and execute the INSERT Command
					scConnection.Open()
					Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
						' CommandTimeout is in seconds, so this command is allowed to run for 60
						' seconds instead of the SqlClient default of 30.
						scCommand.CommandTimeout = 60
						' A Guid is a non-nullable value type, so the key parameter always carries
						' a value and needs no Nothing test.
						scCommand.Parameters.Add("@ProductSuppliersID", SqlDbType.UniqueIdentifier).Value = guidProductSuppliersID
						' SqlClient treats a parameter whose Value is Nothing as not supplied and
						' the server rejects the statement, so a Nothing string has to be sent as
						' DBNull.Value to store NULL.
						If strfldProductCode Is Nothing Then
							scCommand.Parameters.Add("@fldProductCode", SqlDbType.NVarChar).Value = System.DBNull.Value
						Else
							scCommand.Parameters.Add("@fldProductCode", SqlDbType.NVarChar).Value = strfldProductCode
						End If
						If strfldSupplierCode Is Nothing Then
							scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.NVarChar).Value = System.DBNull.Value
						Else
							scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.NVarChar).Value = strfldSupplierCode
						End If
						' For a Nullable(Of Integer), "Is Nothing" is True exactly when HasValue
						' is False, so an order with no value becomes NULL.
						If intProductSuppliersOrder Is Nothing Then
							scCommand.Parameters.Add("@ProductSuppliersOrder", SqlDbType.Int).Value = System.DBNull.Value
						Else
							' Assigning the Nullable to the Object-typed Value boxes the
							' underlying Integer; for example, an order of 3 is sent as the Int 3.
							scCommand.Parameters.Add("@ProductSuppliersOrder", SqlDbType.Int).Value = intProductSuppliersOrder
						End If
						If strProductSuppliersCode Is Nothing Then
							scCommand.Parameters.Add("@ProductSuppliersCode", SqlDbType.NVarChar).Value = System.DBNull.Value
						Else
							scCommand.Parameters.Add("@ProductSuppliersCode", SqlDbType.NVarChar).Value = strProductSuppliersCode
						End If
						If blnProductSuppliersIsActive Is Nothing Then
							scCommand.Parameters.Add("@ProductSuppliersIsActive", SqlDbType.Bit).Value = System.DBNull.Value
						Else
							scCommand.Parameters.Add("@ProductSuppliersIsActive", SqlDbType.Bit).Value = blnProductSuppliersIsActive
						End If
						' The affected-row count is discarded, so the caller learns of failure
						' only through exceptions.
						scCommand.ExecuteNonQuery()
					End Using

					' Close Connection
					scConnection.Close()

				End Using


			Catch exp As Threading.ThreadAbortException
				tObject.Exception(exp)
				' A bare Throw rethrows the abort with its original stack trace instead of
				' wrapping it, so it still propagates as a ThreadAbortException.
				Throw
			Catch exp As Exception
				tObject.Exception(exp)
				' Every other failure, whether from opening the connection, a constraint violation
				' or a timeout, is rethrown as an ApplicationException whose message carries the
				' method name and the server's text, with the original exception kept as
				' InnerException.
				Throw New ApplicationException("clsDbProductSuppliers.Insert: Error inserting record to table ""ProductSuppliers"": " & exp.Message, exp)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Takes all six values from the row's indexer, keyed by the FieldName constants, with no
	''' Nothing-to-DBNull step. Any null therefore has to come out of the row as DBNull.Value, or
	''' SqlClient treats that parameter as missing.
	''' </summary>
	Friend Shared Sub InsertManualKeys(drRow As clsDrProductSuppliers)

		Using tObject As New TraceObject()

			Try

				Dim strSQL As String = "INSERT INTO [ProductSuppliers] ([ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive]) VALUES (@ProductSuppliersID, @fldProductCode, @fldSupplierCode, @ProductSuppliersOrder, @ProductSuppliersCode, @ProductSuppliersIsActive)"

				' Create Instance of Connection and Command Object
				Using scConnection As New System.Data.SqlClient.SqlConnection(modGlobals.g_strConnectionString)

					' Open Connection and execute the INSERT Command
					scConnection.Open()
					Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						' The key is read from the row rather than generated here, which is why
						' this variant is used when the caller has already fixed the
						' ProductSuppliersID.
						scCommand.Parameters.Add("@ProductSuppliersID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameProductSuppliersID)
						scCommand.Parameters.Add("@fldProductCode", SqlDbType.NVarChar).Value = drRow(FieldNamefldProductCode)
						scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.NVarChar).Value = drRow(FieldNamefldSupplierCode)
						scCommand.Parameters.Add("@ProductSuppliersOrder", SqlDbType.Int).Value = drRow(FieldNameProductSuppliersOrder)
						scCommand.Parameters.Add("@ProductSuppliersCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductSuppliersCode)
						scCommand.Parameters.Add("@ProductSuppliersIsActive", SqlDbType.Bit).Value = drRow(FieldNameProductSuppliersIsActive)
						scCommand.ExecuteNonQuery()
					End Using

					' Close Connection
					scConnection.Close()

				End Using


			Catch exp As Threading.ThreadAbortException
				tObject.Exception(exp)
				Throw
			Catch exp As Exception
				tObject.Exception(exp)
				Throw New ApplicationException("clsDbProductSuppliers.Insert: Error inserting record to table ""ProductSuppliers"": " & exp.Message, exp)
			End Try

		End Using

	End Sub


#End Region

#Region " Connection-based Method definitions "

	''' <summary>
	''' Runs on a connection the caller supplies, which must already be open; this method neither
	''' opens nor closes it. No transaction is attached, so if the connection has a pending local
	''' transaction, SqlClient refuses to execute the command; use the overload that takes the
	''' transaction instead.
	''' </summary>
	Friend Shared Sub Insert( _
			scConnection As SqlConnection, _
			guidProductSuppliersID As System.Guid, _
			strfldProductCode As String, _
			strfldSupplierCode As String, _
			intProductSuppliersOrder As Nullable(Of Integer), _
			strProductSuppliersCode As String, _
			blnProductSuppliersIsActive As Nullable(Of Boolean))

		Using tObject As New TraceObject()

			Try

				Dim strSQL As String = "INSERT INTO [ProductSuppliers] ([ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive]) VALUES (@ProductSuppliersID, @fldProductCode, @fldSupplierCode, @ProductSuppliersOrder, @ProductSuppliersCode, @ProductSuppliersIsActive)"

				' Create Instance of Command Object
				Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)

					' Add Parameters
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@ProductSuppliersID", SqlDbType.UniqueIdentifier).Value = guidProductSuppliersID
					If strfldProductCode Is Nothing Then
						scCommand.Parameters.Add("@fldProductCode", SqlDbType.NVarChar).Value = System.DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductCode", SqlDbType.NVarChar).Value = strfldProductCode
					End If
					If strfldSupplierCode Is Nothing Then
						scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.NVarChar).Value = System.DBNull.Value
					Else
						scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.NVarChar).Value = strfldSupplierCode
					End If
					If intProductSuppliersOrder Is Nothing Then
						scCommand.Parameters.Add("@ProductSuppliersOrder", SqlDbType.Int).Value = System.DBNull.Value
					Else
						scCommand.Parameters.Add("@ProductSuppliersOrder", SqlDbType.Int).Value = intProductSuppliersOrder
					End If
					If strProductSuppliersCode Is Nothing Then
						scCommand.Parameters.Add("@ProductSuppliersCode", SqlDbType.NVarChar).Value = System.DBNull.Value
					Else
						scCommand.Parameters.Add("@ProductSuppliersCode", SqlDbType.NVarChar).Value = strProductSuppliersCode
					End If
					If blnProductSuppliersIsActive Is Nothing Then
						scCommand.Parameters.Add("@ProductSuppliersIsActive", SqlDbType.Bit).Value = System.DBNull.Value
					Else
						scCommand.Parameters.Add("@ProductSuppliersIsActive", SqlDbType.Bit).Value = blnProductSuppliersIsActive
					End If

					' Execute the INSERT Command
					scCommand.ExecuteNonQuery()
				End Using

			Catch exp As Threading.ThreadAbortException
				tObject.Exception(exp)
				Throw
			Catch exp As Exception
				tObject.Exception(exp)
				Throw New ApplicationException("clsDbProductSuppliers.Insert: Error inserting record to table ""ProductSuppliers"": " & exp.Message, exp)
			End Try

		End Using

	End Sub

	''' <summary>
	''' This is the row-driven insert on a caller-opened connection. As with the connection-less row
	''' variant, nulls in the row must already be DBNull.Value, and connection state stays the
	''' caller's responsibility.
	''' </summary>
	Friend Shared Sub InsertManualKeys( _
			scConnection As SqlConnection, _
			drRow As clsDrProductSuppliers)

		Using tObject As New TraceObject()

			Try

				Dim strSQL As String = "INSERT INTO [ProductSuppliers] ([ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive]) VALUES (@ProductSuppliersID, @fldProductCode, @fldSupplierCode, @ProductSuppliersOrder, @ProductSuppliersCode, @ProductSuppliersIsActive)"

				' Create Instance of Command Object
				Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)

					' Add Parameters
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@ProductSuppliersID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameProductSuppliersID)
					scCommand.Parameters.Add("@fldProductCode", SqlDbType.NVarChar).Value = drRow(FieldNamefldProductCode)
					scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.NVarChar).Value = drRow(FieldNamefldSupplierCode)
					scCommand.Parameters.Add("@ProductSuppliersOrder", SqlDbType.Int).Value = drRow(FieldNameProductSuppliersOrder)
					scCommand.Parameters.Add("@ProductSuppliersCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductSuppliersCode)
					scCommand.Parameters.Add("@ProductSuppliersIsActive", SqlDbType.Bit).Value = drRow(FieldNameProductSuppliersIsActive)

					' Execute the INSERT Command
					scCommand.ExecuteNonQuery()
				End Using

			Catch exp As Threading.ThreadAbortException
				tObject.Exception(exp)
				Throw
			Catch exp As Exception
				tObject.Exception(exp)
				Throw New ApplicationException("clsDbProductSuppliers.Insert: Error inserting record to table ""ProductSuppliers"": " & exp.Message, exp)
			End Try

		End Using

	End Sub


	''' <summary>
	''' Enlists the INSERT in the caller's transaction by passing stTransaction to the SqlCommand
	''' constructor. Committing or rolling back is left to the caller, and after an exception here
	''' the transaction is still open and the caller must roll it back. The transaction has to
	''' belong to scConnection.
	''' </summary>
	Friend Shared Sub Insert( _
			scConnection As SqlConnection, _
			stTransaction As SqlTransaction, _
			guidProductSuppliersID As System.Guid, _
			strfldProductCode As String, _
			strfldSupplierCode As String, _
			intProductSuppliersOrder As Nullable(Of Integer), _
			strProductSuppliersCode As String, _
			blnProductSuppliersIsActive As Nullable(Of Boolean))

		Using tObject As New TraceObject()

			Try

				Dim strSQL As String = "INSERT INTO [ProductSuppliers] ([ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive]) VALUES (@ProductSuppliersID, @fldProductCode, @fldSupplierCode, @ProductSuppliersOrder, @ProductSuppliersCode, @ProductSuppliersIsActive)"

				' Create Instance of Command Object
				Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

					' Add Parameters
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@ProductSuppliersID", SqlDbType.UniqueIdentifier).Value = guidProductSuppliersID
					If strfldProductCode Is Nothing Then
						scCommand.Parameters.Add("@fldProductCode", SqlDbType.NVarChar).Value = System.DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductCode", SqlDbType.NVarChar).Value = strfldProductCode
					End If
					If strfldSupplierCode Is Nothing Then
						scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.NVarChar).Value = System.DBNull.Value
					Else
						scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.NVarChar).Value = strfldSupplierCode
					End If
					If intProductSuppliersOrder Is Nothing Then
						scCommand.Parameters.Add("@ProductSuppliersOrder", SqlDbType.Int).Value = System.DBNull.Value
					Else
						scCommand.Parameters.Add("@ProductSuppliersOrder", SqlDbType.Int).Value = intProductSuppliersOrder
					End If
					If strProductSuppliersCode Is Nothing Then
						scCommand.Parameters.Add("@ProductSuppliersCode", SqlDbType.NVarChar).Value = System.DBNull.Value
					Else
						scCommand.Parameters.Add("@ProductSuppliersCode", SqlDbType.NVarChar).Value = strProductSuppliersCode
					End If
					If blnProductSuppliersIsActive Is Nothing Then
						scCommand.Parameters.Add("@ProductSuppliersIsActive", SqlDbType.Bit).Value = System.DBNull.Value
					Else
						scCommand.Parameters.Add("@ProductSuppliersIsActive", SqlDbType.Bit).Value = blnProductSuppliersIsActive
					End If

					' Execute the INSERT Command
					scCommand.ExecuteNonQuery()
				End Using

			Catch exp As Threading.ThreadAbortException
				tObject.Exception(exp)
				Throw
			Catch exp As Exception
				tObject.Exception(exp)
				Throw New ApplicationException("clsDbProductSuppliers.Insert: Error inserting record to table ""ProductSuppliers"": " & exp.Message, exp)
			End Try

		End Using

	End Sub

	''' <summary>
	''' This is the row-driven insert inside the caller's transaction. It combines the DBNull
	''' requirement of the row variants with the commit and rollback duties of the transactional
	''' overloads.
	''' </summary>
	Friend Shared Sub InsertManualKeys( _
			scConnection As SqlConnection, _
			stTransaction As SqlTransaction, _
			drRow As clsDrProductSuppliers)

		Using tObject As New TraceObject()

			Try

				Dim strSQL As String = "INSERT INTO [ProductSuppliers] ([ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive]) VALUES (@ProductSuppliersID, @fldProductCode, @fldSupplierCode, @ProductSuppliersOrder, @ProductSuppliersCode, @ProductSuppliersIsActive)"

				' Create Instance of Command Object
				Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

					' Add Parameters
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@ProductSuppliersID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameProductSuppliersID)
					scCommand.Parameters.Add("@fldProductCode", SqlDbType.NVarChar).Value = drRow(FieldNamefldProductCode)
					scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.NVarChar).Value = drRow(FieldNamefldSupplierCode)
					scCommand.Parameters.Add("@ProductSuppliersOrder", SqlDbType.Int).Value = drRow(FieldNameProductSuppliersOrder)
					scCommand.Parameters.Add("@ProductSuppliersCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductSuppliersCode)
					scCommand.Parameters.Add("@ProductSuppliersIsActive", SqlDbType.Bit).Value = drRow(FieldNameProductSuppliersIsActive)

					' Execute the INSERT Command
					scCommand.ExecuteNonQuery()
				End Using

			Catch exp As Threading.ThreadAbortException
				tObject.Exception(exp)
				Throw
			Catch exp As Exception
				tObject.Exception(exp)
				Throw New ApplicationException("clsDbProductSuppliers.Insert: Error inserting record to table ""ProductSuppliers"": " & exp.Message, exp)
			End Try

		End Using

	End Sub


#End Region


#Region " Connection-less Method definitions "

	''' <summary>
	''' Overwrites all five non-key columns of the row with the given ProductSuppliersID. A Nothing
	''' argument clears that column to NULL rather than leaving it unchanged. If no row matches the
	''' key, zero rows are affected and no error is raised, because the count is discarded.
	''' </summary>
	Friend Shared Sub Update( _
			guidProductSuppliersID As System.Guid, _
			strfldProductCode As String, _
			strfldSupplierCode As String, _
			intProductSuppliersOrder As Nullable(Of Integer), _
			strProductSuppliersCode As String, _
			blnProductSuppliersIsActive As Nullable(Of Boolean))

		Using tObject As New TraceObject()

			Try

				' The WHERE clause matches only on the key, so this statement updates at most one
				' row when ProductSuppliersID is unique.
				Dim strSQL As String = "UPDATE [ProductSuppliers] SET [fldProductCode] = @fldProductCode, [fldSupplierCode] = @fldSupplierCode, [ProductSuppliersOrder] = @ProductSuppliersOrder, [ProductSuppliersCode] = @ProductSuppliersCode, [ProductSuppliersIsActive] = @ProductSuppliersIsActive WHERE [ProductSuppliersID] = @ProductSuppliersID"

				' Create Instance of Connection and Command Object
				Using scConnection As New System.Data.SqlClient.SqlConnection(modGlobals.g_strConnectionString)

					' Open Connection and execute the UPDATE Command
					scConnection.Open()
					Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.Add("@ProductSuppliersID", SqlDbType.UniqueIdentifier).Value = guidProductSuppliersID
						If strfldProductCode Is Nothing Then
							scCommand.Parameters.Add("@fldProductCode", SqlDbType.NVarChar).Value = System.DBNull.Value
						Else
							scCommand.Parameters.Add("@fldProductCode", SqlDbType.NVarChar).Value = strfldProductCode
						End If
						If strfldSupplierCode Is Nothing Then
							scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.NVarChar).Value = System.DBNull.Value
						Else
							scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.NVarChar).Value = strfldSupplierCode
						End If
						If intProductSuppliersOrder Is Nothing Then
							scCommand.Parameters.Add("@ProductSuppliersOrder", SqlDbType.Int).Value = System.DBNull.Value
						Else
							scCommand.Parameters.Add("@ProductSuppliersOrder", SqlDbType.Int).Value = intProductSuppliersOrder
						End If
						If strProductSuppliersCode Is Nothing Then
							scCommand.Parameters.Add("@ProductSuppliersCode", SqlDbType.NVarChar).Value = System.DBNull.Value
						Else
							scCommand.Parameters.Add("@ProductSuppliersCode", SqlDbType.NVarChar).Value = strProductSuppliersCode
						End If
						If blnProductSuppliersIsActive Is Nothing Then
							scCommand.Parameters.Add("@ProductSuppliersIsActive", SqlDbType.Bit).Value = System.DBNull.Value
						Else
							scCommand.Parameters.Add("@ProductSuppliersIsActive", SqlDbType.Bit).Value = blnProductSuppliersIsActive
						End If
						scCommand.ExecuteNonQuery()
					End Using

					' Close Connection
					scConnection.Close()

				End Using


			Catch exp As Threading.ThreadAbortException
				tObject.Exception(exp)
				Throw
			Catch exp As Exception
				tObject.Exception(exp)
				Throw New ApplicationException("clsDbProductSuppliers.Update: Error updating record in table ""ProductSuppliers"": " & exp.Message, exp)
			End Try

		End Using

	End Sub

	''' <summary>
	''' This is a full-row update with every value taken from the row's indexer, the key included.
	''' Nulls must already be DBNull.Value, and the columns not changed in the row are still
	''' rewritten with whatever the row holds.
	''' </summary>
	Friend Shared Sub Update(drRow As clsDrProductSuppliers)

		Using tObject As New TraceObject()

			Try

				Dim strSQL As String = "UPDATE [ProductSuppliers] SET [fldProductCode] = @fldProductCode, [fldSupplierCode] = @fldSupplierCode, [ProductSuppliersOrder] = @ProductSuppliersOrder, [ProductSuppliersCode] = @ProductSuppliersCode, [ProductSuppliersIsActive] = @ProductSuppliersIsActive WHERE [ProductSuppliersID] = @ProductSuppliersID"

				' Create Instance of Connection and Command Object
				Using scConnection As New System.Data.SqlClient.SqlConnection(modGlobals.g_strConnectionString)

					' Open Connection and execute the UPDATE Command
					scConnection.Open()
					Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						' The row's own ProductSuppliersID selects the record, so changing that
						' field in the row redirects the UPDATE rather than changing the stored
						' key.
						scCommand.Parameters.Add("@ProductSuppliersID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameProductSuppliersID)
						scCommand.Parameters.Add("@fldProductCode", SqlDbType.NVarChar).Value = drRow(FieldNamefldProductCode)
						scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.NVarChar).Value = drRow(FieldNamefldSupplierCode)
						scCommand.Parameters.Add("@ProductSuppliersOrder", SqlDbType.Int).Value = drRow(FieldNameProductSuppliersOrder)
						scCommand.Parameters.Add("@ProductSuppliersCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductSuppliersCode)
						scCommand.Parameters.Add("@ProductSuppliersIsActive", SqlDbType.Bit).Value = drRow(FieldNameProductSuppliersIsActive)
						scCommand.ExecuteNonQuery()
					End Using

					' Close Connection
					scConnection.Close()

				End Using


			Catch exp As Threading.ThreadAbortException
				tObject.Exception(exp)
				Throw
			Catch exp As Exception
				tObject.Exception(exp)
				Throw New ApplicationException("clsDbProductSuppliers.Update: Error updating record in table ""ProductSuppliers"": " & exp.Message, exp)
			End Try

		End Using

	End Sub


  ''' <summary>
  ''' Updates only the columns the caller passes as SqlParameter objects, leaving every other column
  ''' untouched. Each parameter's name, minus its '@', is used as the column name, so the parameter
  ''' names must match real column names exactly.
  ''' </summary>
  Friend Shared Sub Update(guidProductSuppliersID As Guid, ParamArray aspParams As SqlParameter())

    ' NOTE. If we are supplied with parameters as SqlParameter objects then we know the type.
    ' there is no need to pass in the Type.

    Using tObject As New TraceObject()

      ' The SQL is assembled at run time here, unlike the fixed statements in the other methods,
      ' because the SET list depends on which parameters are passed.
      Dim strSQL As String
      ' This list collects one "[Column] = @Column" fragment per parameter, in the order the
      ' parameters are passed.
      Dim strUpdateCFields As New List(Of String)

      Try

        ' Build the list of columns to be updated "comma delimited". i.e "[ID] = @ID, [Name] = @Name, etc"

        For Each drParam As SqlParameter In aspParams
          ' The name check throws inside the Try, so the general Catch wraps it again and the
          ' caller sees an ApplicationException whose message has the Update prefix and whose
          ' InnerException holds this one.
          If Not (drParam.ParameterName.StartsWith("@")) Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & drParam.ParameterName)
          End If
          ' TrimStart removes every leading '@' from the name. For example, a parameter named
          ' "@ProductSuppliersOrder" produces "[ProductSuppliersOrder] = @ProductSuppliersOrder",
          ' while the parameter itself keeps its original name for binding.
          strUpdateCFields.Add("[" & drParam.ParameterName.TrimStart("@"c) & "] = " & drParam.ParameterName)
        Next

        ' UPDATE SQL Statement
        strSQL = "UPDATE [ProductSuppliers] SET " & String.Join(", ", strUpdateCFields.ToArray) & " WHERE [ProductSuppliersID] = @ProductSuppliersID"

        ' Create Instance of Connection and Command Object
        Using scConnection As New System.Data.SqlClient.SqlConnection(modGlobals.g_strConnectionString)

          ' Open Connection and execute the UPDATE Command
          scConnection.Open()
          Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
            scCommand.CommandTimeout = 60
            ' The key parameter is added under a fixed name, so passing a parameter named
            ' @ProductSuppliersID in aspParams would duplicate that name and make the command
            ' fail.
            scCommand.Parameters.Add("@ProductSuppliersID", SqlDbType.UniqueIdentifier).Value = guidProductSuppliersID
            ' AddRange adds the caller's SqlParameter objects themselves, not copies. SqlClient
            ' refuses a parameter that already belongs to another command's collection, so the
            ' same objects cannot be passed to a second call.
            scCommand.Parameters.AddRange(aspParams)
            ' Parameters are bound by name, so adding the key before or after the caller's
            ' parameters makes no difference to the statement.
            scCommand.ExecuteNonQuery()
          End Using

          ' Close Connection
          scConnection.Close()

        End Using


      Catch exp As Threading.ThreadAbortException
        tObject.Exception(exp)
        Throw
      Catch exp As Exception
        tObject.Exception(exp)
        ' Exceptions from building the SET list, from the name check and from execution all end up
        ' here, with the original kept as InnerException.
        Throw New ApplicationException("clsDbProductSuppliers.Update: Error updating record in table ""ProductSuppliers"": " & exp.Message, exp)
      End Try

    End Using

  End Sub


#End Region

End Class
