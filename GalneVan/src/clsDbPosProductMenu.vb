' Writes rows to the PosProductMenu table with parameterized INSERT statements, one row per call.
' Each column has a public name constant and a public type constant. The Insert overloads take one
' argument per column and turn empty optional values into DBNull. The InsertManualKeys overloads
' instead read every value from a row object, using the name constants as keys. Of each pair, one
' overload opens and closes its own connection from g_strConnectionString, and the other runs on a
' connection the caller supplies and leaves that connection open. All four log failures through a
' TraceObject and rethrow them, wrapping every exception other than a thread abort in an
' ApplicationException.
Partial Public NotInheritable Class clsDbPosProductMenu

	''' <summary>
	''' The name constants are the keys InsertManualKeys uses to read values out of the row, so
	''' renaming one changes which row item gets read. The Insert methods write their SqlDbType
	''' values inline rather than reading the type constants, so editing a type constant here does
	''' not change the parameter types bound below.
	''' </summary>
	Public Const FieldNameProductMenuGuid As String = "ProductMenuGuid"
	Public Const FieldTypeProductMenuGuid As SqlDbType = SqlDbType.UniqueIdentifier

	''' <summary>
	''' Nullable in the Insert overloads; a menu entry passed without a parent is stored with NULL
	''' here.
	''' </summary>
	Public Const FieldNameProductMenuParentGuid As String = "ProductMenuParentGuid"
	Public Const FieldTypeProductMenuParentGuid As SqlDbType = SqlDbType.UniqueIdentifier

	Public Const FieldNameProductMenuPage As String = "ProductMenuPage"
	Public Const FieldTypeProductMenuPage As SqlDbType = SqlDbType.Int

	Public Const FieldNameProductMenuXPos As String = "ProductMenuXPos"
	Public Const FieldTypeProductMenuXPos As SqlDbType = SqlDbType.Int

	Public Const FieldNameProductMenuYPos As String = "ProductMenuYPos"
	Public Const FieldTypeProductMenuYPos As SqlDbType = SqlDbType.Int

	Public Const FieldNameProductMenuWidth As String = "ProductMenuWidth"
	Public Const FieldTypeProductMenuWidth As SqlDbType = SqlDbType.Int

	Public Const FieldNameProductMenuHeight As String = "ProductMenuHeight"
	Public Const FieldTypeProductMenuHeight As SqlDbType = SqlDbType.Int

	Public Const FieldNameProductMenuText As String = "ProductMenuText"
	Public Const FieldTypeProductMenuText As SqlDbType = SqlDbType.NVarChar

	''' <summary>
	''' Bound as a byte array; the Insert overloads store a Nothing array as NULL.
	''' </summary>
	Public Const FieldNameProductMenuImage As String = "ProductMenuImage"
	Public Const FieldTypeProductMenuImage As SqlDbType = SqlDbType.Image

	''' <summary>
	''' The Insert overloads bind this column as given, with no DBNull substitution.
	''' </summary>
	Public Const FieldNameProductMenuProductCode As String = "ProductMenuProductCode"
	Public Const FieldTypeProductMenuProductCode As SqlDbType = SqlDbType.VarChar

	Public Const FieldNameProductMenuFont As String = "ProductMenuFont"
	Public Const FieldTypeProductMenuFont As SqlDbType = SqlDbType.VarChar

	''' <summary>
	''' Declared Decimal like the outline size; these are the only two non-integer numeric columns.
	''' </summary>
	Public Const FieldNameProductMenuFontSize As String = "ProductMenuFontSize"
	Public Const FieldTypeProductMenuFontSize As SqlDbType = SqlDbType.Decimal

	Public Const FieldNameProductMenuFontStyle As String = "ProductMenuFontStyle"
	Public Const FieldTypeProductMenuFontStyle As SqlDbType = SqlDbType.Int

	Public Const FieldNameProductMenuFontAlignment As String = "ProductMenuFontAlignment"
	Public Const FieldTypeProductMenuFontAlignment As SqlDbType = SqlDbType.Int

	Public Const FieldNameProductMenuFontColor As String = "ProductMenuFontColor"
	Public Const FieldTypeProductMenuFontColor As SqlDbType = SqlDbType.Int

	Public Const FieldNameProductMenuFontOutlineColor As String = "ProductMenuFontOutlineColor"
	Public Const FieldTypeProductMenuFontOutlineColor As SqlDbType = SqlDbType.Int

	Public Const FieldNameProductMenuOutlineSize As String = "ProductMenuOutlineSize"
	Public Const FieldTypeProductMenuOutlineSize As SqlDbType = SqlDbType.Decimal

	Public Const FieldNameProductMenuBackgroundColor As String = "ProductMenuBackgroundColor"
	Public Const FieldTypeProductMenuBackgroundColor As SqlDbType = SqlDbType.Int

	''' <summary>
	''' Inserts one row from separate values on a connection it opens itself. Optional numbers and
	''' the parent guid arrive as Nullable, and the image and font arrive as references. Each of
	''' these is stored as NULL when empty. The key guid, page, position, size, text and product
	''' code are always bound exactly as passed.
	''' </summary>
	Friend Shared Sub Insert(ByVal guidProductMenuGuid As System.Guid, _
  ByVal guidProductMenuParentGuid As Nullable(Of System.Guid), _
  ByVal intProductMenuPage As Integer, _
  ByVal intProductMenuXPos As Integer, _
  ByVal intProductMenuYPos As Integer, _
  ByVal intProductMenuWidth As Integer, _
  ByVal intProductMenuHeight As Integer, _
  ByVal strProductMenuText As String, _
  ByVal abytProductMenuImage() As Byte, _
  ByVal strProductMenuProductCode As String, _
  ByVal strProductMenuFont As String, _
  ByVal decProductMenuFontSize As Nullable(Of Decimal), _
  ByVal intProductMenuFontStyle As Nullable(Of Integer), _
  ByVal intProductMenuFontAlignment As Nullable(Of Integer), _
  ByVal intProductMenuFontColor As Nullable(Of Integer), _
  ByVal intProductMenuFontOutlineColor As Nullable(Of Integer), _
  ByVal decProductMenuOutlineSize As Nullable(Of Decimal), _
  ByVal intProductMenuBackgroundColor As Nullable(Of Integer))
		' The trace object spans the whole call, so the handlers below can log through it before
		' the exception leaves the method. Its Using block disposes it on every exit path.
		Using objTrace = New TraceObject()
			Try
				' The eighteen columns pair with the eighteen placeholders by position. A new
				' column must go into both lists at the same place and needs a parameter with the
				' matching @ name further down. A placeholder that is never added as a parameter
				' makes the server reject the statement.
				Const strSqlInsert As String = "INSERT INTO [PosProductMenu] (" & _
			  "[ProductMenuGuid]" & _
			  ", [ProductMenuParentGuid]" & _
			  ", [ProductMenuPage]" & _
			  ", [ProductMenuXPos]" & _
			  ", [ProductMenuYPos]" & _
			  ", [ProductMenuWidth]" & _
			  ", [ProductMenuHeight]" & _
			  ", [ProductMenuText]" & _
			  ", [ProductMenuImage]" & _
			  ", [ProductMenuProductCode]" & _
			  ", [ProductMenuFont]" & _
			  ", [ProductMenuFontSize]" & _
			  ", [ProductMenuFontStyle]" & _
			  ", [ProductMenuFontAlignment]" & _
			  ", [ProductMenuFontColor]" & _
			  ", [ProductMenuFontOutlineColor]" & _
			  ", [ProductMenuOutlineSize]" & _
			  ", [ProductMenuBackgroundColor]" & _
				") VALUES (" & _
			  "@ProductMenuGuid" & _
			  ", @ProductMenuParentGuid" & _
			  ", @ProductMenuPage" & _
			  ", @ProductMenuXPos" & _
			  ", @ProductMenuYPos" & _
			  ", @ProductMenuWidth" & _
			  ", @ProductMenuHeight" & _
			  ", @ProductMenuText" & _
			  ", @ProductMenuImage" & _
			  ", @ProductMenuProductCode" & _
			  ", @ProductMenuFont" & _
			  ", @ProductMenuFontSize" & _
			  ", @ProductMenuFontStyle" & _
			  ", @ProductMenuFontAlignment" & _
			  ", @ProductMenuFontColor" & _
			  ", @ProductMenuFontOutlineColor" & _
			  ", @ProductMenuOutlineSize" & _
			  ", @ProductMenuBackgroundColor" & _
				")"

				' The connection lives only for this one statement and takes its settings from the
				' shared g_strConnectionString.
				Using scConnection = New SqlClient.SqlConnection(g_strConnectionString)

					scConnection.Open()

					Using scCommand = New SqlClient.SqlCommand(strSqlInsert, scConnection)

						' Gives the statement up to 60 seconds. A timeout then surfaces as an
						' exception and reaches the general handler below.
						scCommand.CommandTimeout = 60
						scCommand.Parameters.Add("@ProductMenuGuid", SqlDbType.UniqueIdentifier).Value = guidProductMenuGuid
						' Boxing an empty Nullable gives Nothing, which SqlClient treats as a
						' parameter that was never supplied, so DBNull.Value is bound to store SQL
						' NULL. With a value, the Nullable boxes to the plain Guid. For example,
						' guidProductMenuParentGuid = Nothing stores NULL in
						' ProductMenuParentGuid.
						If Not guidProductMenuParentGuid.HasValue Then
							scCommand.Parameters.Add("@ProductMenuParentGuid", SqlDbType.UniqueIdentifier).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@ProductMenuParentGuid", SqlDbType.UniqueIdentifier).Value = guidProductMenuParentGuid
						End If
						scCommand.Parameters.Add("@ProductMenuPage", SqlDbType.Int).Value = intProductMenuPage
						scCommand.Parameters.Add("@ProductMenuXPos", SqlDbType.Int).Value = intProductMenuXPos
						scCommand.Parameters.Add("@ProductMenuYPos", SqlDbType.Int).Value = intProductMenuYPos
						scCommand.Parameters.Add("@ProductMenuWidth", SqlDbType.Int).Value = intProductMenuWidth
						scCommand.Parameters.Add("@ProductMenuHeight", SqlDbType.Int).Value = intProductMenuHeight
						' Text and product code get no Nothing check; whatever string arrives is
						' bound as is. No Size is set, so SqlClient sizes the parameter from the
						' string's length.
						scCommand.Parameters.Add("@ProductMenuText", SqlDbType.NVarChar).Value = strProductMenuText
						' Only a Nothing array becomes NULL. A zero-length array is not Nothing,
						' so it is stored as an empty value.
						If abytProductMenuImage Is Nothing Then
							scCommand.Parameters.Add("@ProductMenuImage", SqlDbType.Image).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@ProductMenuImage", SqlDbType.Image).Value = abytProductMenuImage
						End If
						scCommand.Parameters.Add("@ProductMenuProductCode", SqlDbType.VarChar).Value = strProductMenuProductCode
						' Font is the only string column here with a Nothing check, so leaving the
						' font out stores NULL.
						If strProductMenuFont Is Nothing Then
							scCommand.Parameters.Add("@ProductMenuFont", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@ProductMenuFont", SqlDbType.VarChar).Value = strProductMenuFont
						End If
						' Each remaining optional column follows the same pattern: no value binds
						' DBNull.Value, and a value binds the underlying number. Traced example:
						' FontSize = Nothing and FontColor = 255 store NULL and 255. The decimal
						' parameters carry no Precision or Scale, so SqlClient takes them from the
						' value; 12.5 binds with a scale of 1.
						If Not decProductMenuFontSize.HasValue Then
							scCommand.Parameters.Add("@ProductMenuFontSize", SqlDbType.Decimal).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@ProductMenuFontSize", SqlDbType.Decimal).Value = decProductMenuFontSize
						End If
						If Not intProductMenuFontStyle.HasValue Then
							scCommand.Parameters.Add("@ProductMenuFontStyle", SqlDbType.Int).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@ProductMenuFontStyle", SqlDbType.Int).Value = intProductMenuFontStyle
						End If
						If Not intProductMenuFontAlignment.HasValue Then
							scCommand.Parameters.Add("@ProductMenuFontAlignment", SqlDbType.Int).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@ProductMenuFontAlignment", SqlDbType.Int).Value = intProductMenuFontAlignment
						End If
						If Not intProductMenuFontColor.HasValue Then
							scCommand.Parameters.Add("@ProductMenuFontColor", SqlDbType.Int).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@ProductMenuFontColor", SqlDbType.Int).Value = intProductMenuFontColor
						End If
						If Not intProductMenuFontOutlineColor.HasValue Then
							scCommand.Parameters.Add("@ProductMenuFontOutlineColor", SqlDbType.Int).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@ProductMenuFontOutlineColor", SqlDbType.Int).Value = intProductMenuFontOutlineColor
						End If
						If Not decProductMenuOutlineSize.HasValue Then
							scCommand.Parameters.Add("@ProductMenuOutlineSize", SqlDbType.Decimal).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@ProductMenuOutlineSize", SqlDbType.Decimal).Value = decProductMenuOutlineSize
						End If
						If Not intProductMenuBackgroundColor.HasValue Then
							scCommand.Parameters.Add("@ProductMenuBackgroundColor", SqlDbType.Int).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@ProductMenuBackgroundColor", SqlDbType.Int).Value = intProductMenuBackgroundColor
						End If

						' Runs the insert and discards the affected-row count. A caller learns of
						' a failure only through an exception, such as a constraint error reported
						' by the server.
						scCommand.ExecuteNonQuery()

					End Using

					' Closes the connection as soon as the insert succeeds. If an exception skips
					' this line, leaving the Using block still disposes the connection.
					scConnection.Close()

				End Using

			Catch _threadAbortEx As Threading.ThreadAbortException
				' This handler must stay ahead of the general Catch, because the first matching
				' Catch wins and a thread abort would otherwise be wrapped. A bare Throw rethrows
				' it unchanged and keeps its original stack trace.
				objTrace.Exception(_threadAbortEx)
				Throw
			Catch ex As Exception

				' Any other failure is logged first and then replaced by an ApplicationException.
				' Its message prefixes the method and table names to the original message, and its
				' InnerException holds the original. Callers that look for a SqlException must
				' therefore check InnerException.
				objTrace.Exception(ex)

				Throw New ApplicationException("clsDbPosProductMenu.Insert: Error inserting record to table ""PosProductMenu"": " & ex.Message, ex)

			End Try
		End Using
	End Sub

	''' <summary>
	''' Inserts one row copied from drRow on a connection it opens itself. It does no null handling
	''' of its own: each value is read from drRow by a name constant and bound exactly as returned.
	''' For an empty column, the row must yield DBNull.Value rather than Nothing, because SqlClient
	''' treats Nothing as a parameter that was never supplied.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrPosProductMenu)
		Using objTrace = New TraceObject()
			Try
				' The same statement text as Insert, column for column. A schema change has to be
				' repeated in all four methods and in the constants above.
				Const strSqlInsert As String = "INSERT INTO [PosProductMenu] (" & _
			  "[ProductMenuGuid]" & _
			  ", [ProductMenuParentGuid]" & _
			  ", [ProductMenuPage]" & _
			  ", [ProductMenuXPos]" & _
			  ", [ProductMenuYPos]" & _
			  ", [ProductMenuWidth]" & _
			  ", [ProductMenuHeight]" & _
			  ", [ProductMenuText]" & _
			  ", [ProductMenuImage]" & _
			  ", [ProductMenuProductCode]" & _
			  ", [ProductMenuFont]" & _
			  ", [ProductMenuFontSize]" & _
			  ", [ProductMenuFontStyle]" & _
			  ", [ProductMenuFontAlignment]" & _
			  ", [ProductMenuFontColor]" & _
			  ", [ProductMenuFontOutlineColor]" & _
			  ", [ProductMenuOutlineSize]" & _
			  ", [ProductMenuBackgroundColor]" & _
				") VALUES (" & _
			  "@ProductMenuGuid" & _
			  ", @ProductMenuParentGuid" & _
			  ", @ProductMenuPage" & _
			  ", @ProductMenuXPos" & _
			  ", @ProductMenuYPos" & _
			  ", @ProductMenuWidth" & _
			  ", @ProductMenuHeight" & _
			  ", @ProductMenuText" & _
			  ", @ProductMenuImage" & _
			  ", @ProductMenuProductCode" & _
			  ", @ProductMenuFont" & _
			  ", @ProductMenuFontSize" & _
			  ", @ProductMenuFontStyle" & _
			  ", @ProductMenuFontAlignment" & _
			  ", @ProductMenuFontColor" & _
			  ", @ProductMenuFontOutlineColor" & _
			  ", @ProductMenuOutlineSize" & _
			  ", @ProductMenuBackgroundColor" & _
				")"

				' Same per-call connection as the first Insert: opened here and gone when the
				' Using block ends.
				Using scConnection = New SqlClient.SqlConnection(g_strConnectionString)

					scConnection.Open()

					Using scCommand = New SqlClient.SqlCommand(strSqlInsert, scConnection)

						scCommand.CommandTimeout = 60
						' Every value is looked up by a constant from the top of the class, so a
						' renamed constant reads a different item. Because the value is bound as
						' returned, a DBNull held in the row becomes NULL in the table. No
						' conversion happens here, so each item must already fit the parameter
						' type written on its line.
						scCommand.Parameters.Add("@ProductMenuGuid", SqlDbType.UniqueIdentifier).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuGuid)
						scCommand.Parameters.Add("@ProductMenuParentGuid", SqlDbType.UniqueIdentifier).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuParentGuid)
						scCommand.Parameters.Add("@ProductMenuPage", SqlDbType.Int).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuPage)
						scCommand.Parameters.Add("@ProductMenuXPos", SqlDbType.Int).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuXPos)
						scCommand.Parameters.Add("@ProductMenuYPos", SqlDbType.Int).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuYPos)
						scCommand.Parameters.Add("@ProductMenuWidth", SqlDbType.Int).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuWidth)
						scCommand.Parameters.Add("@ProductMenuHeight", SqlDbType.Int).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuHeight)
						scCommand.Parameters.Add("@ProductMenuText", SqlDbType.NVarChar).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuText)
						scCommand.Parameters.Add("@ProductMenuImage", SqlDbType.Image).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuImage)
						scCommand.Parameters.Add("@ProductMenuProductCode", SqlDbType.VarChar).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuProductCode)
						scCommand.Parameters.Add("@ProductMenuFont", SqlDbType.VarChar).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuFont)
						scCommand.Parameters.Add("@ProductMenuFontSize", SqlDbType.Decimal).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuFontSize)
						scCommand.Parameters.Add("@ProductMenuFontStyle", SqlDbType.Int).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuFontStyle)
						scCommand.Parameters.Add("@ProductMenuFontAlignment", SqlDbType.Int).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuFontAlignment)
						scCommand.Parameters.Add("@ProductMenuFontColor", SqlDbType.Int).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuFontColor)
						scCommand.Parameters.Add("@ProductMenuFontOutlineColor", SqlDbType.Int).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuFontOutlineColor)
						scCommand.Parameters.Add("@ProductMenuOutlineSize", SqlDbType.Decimal).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuOutlineSize)
						scCommand.Parameters.Add("@ProductMenuBackgroundColor", SqlDbType.Int).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuBackgroundColor)

						' The affected-row count is discarded, as in Insert; failure is seen only
						' as an exception.
						scCommand.ExecuteNonQuery()

					End Using

					' An exception skips this Close, but the Using block still disposes the
					' connection.
					scConnection.Close()

				End Using

			Catch _threadAbortEx As Threading.ThreadAbortException
				' Same catch order as Insert: a thread abort is logged and rethrown unchanged
				' before the general handler can wrap it.
				objTrace.Exception(_threadAbortEx)
				Throw
			Catch ex As Exception

				' The wrapping message text is the same in all four methods, so the message alone
				' does not show which one failed. The trace entry logged just before it records
				' the original exception.
				objTrace.Exception(ex)

				Throw New ApplicationException("clsDbPosProductMenu.Insert: Error inserting record to table ""PosProductMenu"": " & ex.Message, ex)

			End Try
		End Using
	End Sub

	''' <summary>
	''' Does the same insert as the first Insert, but on a connection the caller supplies. The
	''' method neither opens nor closes that connection, so the caller must pass it already open and
	''' stays its owner. Only the command is disposed here, so one connection can serve several
	''' consecutive calls.
	''' </summary>
	Friend Shared Sub Insert(ByVal scConnection As SqlClient.SqlConnection, _
	 ByVal guidProductMenuGuid As System.Guid, _
	 ByVal guidProductMenuParentGuid As Nullable(Of System.Guid), _
	 ByVal intProductMenuPage As Integer, _
	 ByVal intProductMenuXPos As Integer, _
	 ByVal intProductMenuYPos As Integer, _
	 ByVal intProductMenuWidth As Integer, _
	 ByVal intProductMenuHeight As Integer, _
	 ByVal strProductMenuText As String, _
	 ByVal abytProductMenuImage() As Byte, _
	 ByVal strProductMenuProductCode As String, _
	 ByVal strProductMenuFont As String, _
	 ByVal decProductMenuFontSize As Nullable(Of Decimal), _
	 ByVal intProductMenuFontStyle As Nullable(Of Integer), _
	 ByVal intProductMenuFontAlignment As Nullable(Of Integer), _
	 ByVal intProductMenuFontColor As Nullable(Of Integer), _
	 ByVal intProductMenuFontOutlineColor As Nullable(Of Integer), _
	 ByVal decProductMenuOutlineSize As Nullable(Of Decimal), _
	 ByVal intProductMenuBackgroundColor As Nullable(Of Integer))
		Using objTrace = New TraceObject()
			Try
				Const strSqlInsert As String = "INSERT INTO [PosProductMenu] (" & _
			  "[ProductMenuGuid]" & _
			  ", [ProductMenuParentGuid]" & _
			  ", [ProductMenuPage]" & _
			  ", [ProductMenuXPos]" & _
			  ", [ProductMenuYPos]" & _
			  ", [ProductMenuWidth]" & _
			  ", [ProductMenuHeight]" & _
			  ", [ProductMenuText]" & _
			  ", [ProductMenuImage]" & _
			  ", [ProductMenuProductCode]" & _
			  ", [ProductMenuFont]" & _
			  ", [ProductMenuFontSize]" & _
			  ", [ProductMenuFontStyle]" & _
			  ", [ProductMenuFontAlignment]" & _
			  ", [ProductMenuFontColor]" & _
			  ", [ProductMenuFontOutlineColor]" & _
			  ", [ProductMenuOutlineSize]" & _
			  ", [ProductMenuBackgroundColor]" & _
				") VALUES (" & _
			  "@ProductMenuGuid" & _
			  ", @ProductMenuParentGuid" & _
			  ", @ProductMenuPage" & _
			  ", @ProductMenuXPos" & _
			  ", @ProductMenuYPos" & _
			  ", @ProductMenuWidth" & _
			  ", @ProductMenuHeight" & _
			  ", @ProductMenuText" & _
			  ", @ProductMenuImage" & _
			  ", @ProductMenuProductCode" & _
			  ", @ProductMenuFont" & _
			  ", @ProductMenuFontSize" & _
			  ", @ProductMenuFontStyle" & _
			  ", @ProductMenuFontAlignment" & _
			  ", @ProductMenuFontColor" & _
			  ", @ProductMenuFontOutlineColor" & _
			  ", @ProductMenuOutlineSize" & _
			  ", @ProductMenuBackgroundColor" & _
				")"

				' Only the command is wrapped in Using. The caller's connection stays open whether
				' the insert succeeds or fails.
				Using scCommand = New SqlClient.SqlCommand(strSqlInsert, scConnection)

					' Same 60-second limit as the overload that opens its own connection.
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@ProductMenuGuid", SqlDbType.UniqueIdentifier).Value = guidProductMenuGuid
					' Same DBNull substitution as the first Insert: an empty Nullable or a Nothing
					' reference stores NULL, and every other value is bound as passed.
					If Not guidProductMenuParentGuid.HasValue Then
						scCommand.Parameters.Add("@ProductMenuParentGuid", SqlDbType.UniqueIdentifier).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@ProductMenuParentGuid", SqlDbType.UniqueIdentifier).Value = guidProductMenuParentGuid
					End If
					scCommand.Parameters.Add("@ProductMenuPage", SqlDbType.Int).Value = intProductMenuPage
					scCommand.Parameters.Add("@ProductMenuXPos", SqlDbType.Int).Value = intProductMenuXPos
					scCommand.Parameters.Add("@ProductMenuYPos", SqlDbType.Int).Value = intProductMenuYPos
					scCommand.Parameters.Add("@ProductMenuWidth", SqlDbType.Int).Value = intProductMenuWidth
					scCommand.Parameters.Add("@ProductMenuHeight", SqlDbType.Int).Value = intProductMenuHeight
					' Text and product code are again bound without a Nothing check.
					scCommand.Parameters.Add("@ProductMenuText", SqlDbType.NVarChar).Value = strProductMenuText
					If abytProductMenuImage Is Nothing Then
						scCommand.Parameters.Add("@ProductMenuImage", SqlDbType.Image).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@ProductMenuImage", SqlDbType.Image).Value = abytProductMenuImage
					End If
					scCommand.Parameters.Add("@ProductMenuProductCode", SqlDbType.VarChar).Value = strProductMenuProductCode
					If strProductMenuFont Is Nothing Then
						scCommand.Parameters.Add("@ProductMenuFont", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@ProductMenuFont", SqlDbType.VarChar).Value = strProductMenuFont
					End If
					If Not decProductMenuFontSize.HasValue Then
						scCommand.Parameters.Add("@ProductMenuFontSize", SqlDbType.Decimal).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@ProductMenuFontSize", SqlDbType.Decimal).Value = decProductMenuFontSize
					End If
					If Not intProductMenuFontStyle.HasValue Then
						scCommand.Parameters.Add("@ProductMenuFontStyle", SqlDbType.Int).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@ProductMenuFontStyle", SqlDbType.Int).Value = intProductMenuFontStyle
					End If
					If Not intProductMenuFontAlignment.HasValue Then
						scCommand.Parameters.Add("@ProductMenuFontAlignment", SqlDbType.Int).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@ProductMenuFontAlignment", SqlDbType.Int).Value = intProductMenuFontAlignment
					End If
					If Not intProductMenuFontColor.HasValue Then
						scCommand.Parameters.Add("@ProductMenuFontColor", SqlDbType.Int).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@ProductMenuFontColor", SqlDbType.Int).Value = intProductMenuFontColor
					End If
					If Not intProductMenuFontOutlineColor.HasValue Then
						scCommand.Parameters.Add("@ProductMenuFontOutlineColor", SqlDbType.Int).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@ProductMenuFontOutlineColor", SqlDbType.Int).Value = intProductMenuFontOutlineColor
					End If
					If Not decProductMenuOutlineSize.HasValue Then
						scCommand.Parameters.Add("@ProductMenuOutlineSize", SqlDbType.Decimal).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@ProductMenuOutlineSize", SqlDbType.Decimal).Value = decProductMenuOutlineSize
					End If
					If Not intProductMenuBackgroundColor.HasValue Then
						scCommand.Parameters.Add("@ProductMenuBackgroundColor", SqlDbType.Int).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@ProductMenuBackgroundColor", SqlDbType.Int).Value = intProductMenuBackgroundColor
					End If

					' On success or failure the connection is left as the caller passed it, and
					' the caller decides what happens to it next.
					scCommand.ExecuteNonQuery()

				End Using

			Catch _threadAbortEx As Threading.ThreadAbortException
				' A thread abort is logged and rethrown unchanged; this Catch must stay before the
				' general one.
				objTrace.Exception(_threadAbortEx)
				Throw
			Catch ex As Exception

				' Logged, then wrapped in an ApplicationException with the original kept as
				' InnerException. The caller's connection is not touched on this path.
				objTrace.Exception(ex)

				Throw New ApplicationException("clsDbPosProductMenu.Insert: Error inserting record to table ""PosProductMenu"": " & ex.Message, ex)

			End Try
		End Using
	End Sub

	''' <summary>
	''' Row-based insert on a caller-supplied open connection. It combines the direct binding of
	''' drRow items from InsertManualKeys with the connection handling of the connection-taking
	''' Insert.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlClient.SqlConnection, ByVal drRow As clsDrPosProductMenu)
		Using objTrace = New TraceObject()
			Try
				Const strSqlInsert As String = "INSERT INTO [PosProductMenu] (" & _
			  "[ProductMenuGuid]" & _
			  ", [ProductMenuParentGuid]" & _
			  ", [ProductMenuPage]" & _
			  ", [ProductMenuXPos]" & _
			  ", [ProductMenuYPos]" & _
			  ", [ProductMenuWidth]" & _
			  ", [ProductMenuHeight]" & _
			  ", [ProductMenuText]" & _
			  ", [ProductMenuImage]" & _
			  ", [ProductMenuProductCode]" & _
			  ", [ProductMenuFont]" & _
			  ", [ProductMenuFontSize]" & _
			  ", [ProductMenuFontStyle]" & _
			  ", [ProductMenuFontAlignment]" & _
			  ", [ProductMenuFontColor]" & _
			  ", [ProductMenuFontOutlineColor]" & _
			  ", [ProductMenuOutlineSize]" & _
			  ", [ProductMenuBackgroundColor]" & _
				") VALUES (" & _
			  "@ProductMenuGuid" & _
			  ", @ProductMenuParentGuid" & _
			  ", @ProductMenuPage" & _
			  ", @ProductMenuXPos" & _
			  ", @ProductMenuYPos" & _
			  ", @ProductMenuWidth" & _
			  ", @ProductMenuHeight" & _
			  ", @ProductMenuText" & _
			  ", @ProductMenuImage" & _
			  ", @ProductMenuProductCode" & _
			  ", @ProductMenuFont" & _
			  ", @ProductMenuFontSize" & _
			  ", @ProductMenuFontStyle" & _
			  ", @ProductMenuFontAlignment" & _
			  ", @ProductMenuFontColor" & _
			  ", @ProductMenuFontOutlineColor" & _
			  ", @ProductMenuOutlineSize" & _
			  ", @ProductMenuBackgroundColor" & _
				")"

				' Only the command is disposed here; the connection passed in remains open and
				' owned by the caller.
				Using scCommand = New SqlClient.SqlCommand(strSqlInsert, scConnection)

					scCommand.CommandTimeout = 60
					' Values go straight from drRow to the parameters by the name constants. An
					' empty column must come out of the row as DBNull.Value to be stored as NULL.
					scCommand.Parameters.Add("@ProductMenuGuid", SqlDbType.UniqueIdentifier).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuGuid)
					scCommand.Parameters.Add("@ProductMenuParentGuid", SqlDbType.UniqueIdentifier).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuParentGuid)
					scCommand.Parameters.Add("@ProductMenuPage", SqlDbType.Int).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuPage)
					scCommand.Parameters.Add("@ProductMenuXPos", SqlDbType.Int).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuXPos)
					scCommand.Parameters.Add("@ProductMenuYPos", SqlDbType.Int).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuYPos)
					scCommand.Parameters.Add("@ProductMenuWidth", SqlDbType.Int).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuWidth)
					scCommand.Parameters.Add("@ProductMenuHeight", SqlDbType.Int).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuHeight)
					scCommand.Parameters.Add("@ProductMenuText", SqlDbType.NVarChar).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuText)
					scCommand.Parameters.Add("@ProductMenuImage", SqlDbType.Image).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuImage)
					scCommand.Parameters.Add("@ProductMenuProductCode", SqlDbType.VarChar).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuProductCode)
					scCommand.Parameters.Add("@ProductMenuFont", SqlDbType.VarChar).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuFont)
					scCommand.Parameters.Add("@ProductMenuFontSize", SqlDbType.Decimal).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuFontSize)
					scCommand.Parameters.Add("@ProductMenuFontStyle", SqlDbType.Int).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuFontStyle)
					scCommand.Parameters.Add("@ProductMenuFontAlignment", SqlDbType.Int).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuFontAlignment)
					scCommand.Parameters.Add("@ProductMenuFontColor", SqlDbType.Int).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuFontColor)
					scCommand.Parameters.Add("@ProductMenuFontOutlineColor", SqlDbType.Int).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuFontOutlineColor)
					scCommand.Parameters.Add("@ProductMenuOutlineSize", SqlDbType.Decimal).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuOutlineSize)
					scCommand.Parameters.Add("@ProductMenuBackgroundColor", SqlDbType.Int).Value = drRow.Item(clsDbPosProductMenu.FieldNameProductMenuBackgroundColor)

					' Runs on the caller's connection and discards the affected-row count.
					scCommand.ExecuteNonQuery()

				End Using

			Catch _threadAbortEx As Threading.ThreadAbortException
				' A thread abort passes through unwrapped after logging, as in the other three
				' methods.
				objTrace.Exception(_threadAbortEx)
				Throw
			Catch ex As Exception

				' Logged, then wrapped with the same message text used by the other three methods,
				' keeping the original exception as InnerException.
				objTrace.Exception(ex)

				Throw New ApplicationException("clsDbPosProductMenu.Insert: Error inserting record to table ""PosProductMenu"": " & ex.Message, ex)

			End Try
		End Using
	End Sub

End Class
