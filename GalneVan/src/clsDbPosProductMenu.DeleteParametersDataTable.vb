' Deletes rows of the PosProductMenu SQL table and filters rows already loaded into a typed
' in-memory table, with both driven by the same SqlParameter objects. Every criterion's parameter
' name, minus its leading "@", must equal a column name, because the Delete and Lookup methods
' build their WHERE or filter text from that name. The Param factory functions produce parameters
' named that way, so their output can go straight into any of these methods. Each method runs
' inside a modPerformance.TraceObject, logs failures to it and rethrows them wrapped in an
' ApplicationException that names the method.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosProductMenu

	''' <summary>
	''' Deletes the row or rows with this key inside the caller's connection and transaction. The
	''' rows-affected count is ignored, so an unknown key completes without error.
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidProductMenuGuid As Guid)
		Using objTrace As New modPerformance.TraceObject
			Try
				Dim strSql As String = "DELETE FROM [PosProductMenu] WHERE [ProductMenuGuid] = @ProductMenuGuid"
				Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
					' The timeout is in seconds.
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)
					scCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				' Thread aborts are logged, then rethrown unchanged so they are not wrapped like
				' ordinary failures.
				objTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				' The original exception is kept as InnerException, and its message is appended
				' for the log.
				Throw New ApplicationException("clsDbPosProductMenu.Delete: Error deleting data from table ""PosProductMenu"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Deletes every row that matches all the given parameters, joined with AND. With no parameters
	''' no WHERE clause is added, so every row in the table is deleted.
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
		Using objTrace As New modPerformance.TraceObject
			Try
				Dim strSql As String
				Dim spParam As SqlParameter
				Dim lstWhere As New List(Of String)
				strSql = "DELETE FROM [PosProductMenu]"
				For Each spParam In aspParams
					' The "@" is required because the column name is taken from the text after it.
					' A name without it would produce SQL that refers to an undeclared variable.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' For example, "@ProductMenuPage" becomes "[ProductMenuPage] =
					' @ProductMenuPage". Trim removes "@" from both ends of the name.
					lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If lstWhere.Count > 0 Then
					' For example, with the Page and XPos parameters the statement becomes "DELETE
					' FROM [PosProductMenu] WHERE [ProductMenuPage] = @ProductMenuPage AND
					' [ProductMenuXPos] = @ProductMenuXPos".
					strSql = strSql & " WHERE " & Join(lstWhere.ToArray(), " AND ")
				End If
				Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					' The caller's parameter objects are added as they are. A SqlParameter already
					' in another command's collection cannot be added again, so pass freshly built
					' parameters.
					scCommand.Parameters.AddRange(aspParams)
					scCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosProductMenu.Delete: Error deleting data from table ""PosProductMenu"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Returns the first row of dtTable whose columns equal all the given values, or Nothing when
	''' none match. The parameters are turned into a DataTable.Select expression, and no database is
	''' queried.
	''' </summary>
	Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtPosProductMenu, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosProductMenu
		Using objTrace As New modPerformance.TraceObject
			Dim lstFilter As New List(Of String)
			Try
				Dim spParam As SqlParameter
				Dim adrRows() As clsDrPosProductMenu
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' String is tested before IsNumeric, so a string such as "12" is compared as
					' quoted text, not as a number.
					If TypeOf spParam.Value Is String Then
						' Embedded quotes are doubled for the expression syntax. For example,
						' "O'Brien" gives ProductMenuText = 'O''Brien'.
						lstFilter.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
					ElseIf TypeOf spParam.Value Is Boolean Then
						' CStr of a Boolean gives "True" or "False", which the filter expression
						' accepts as literals.
						lstFilter.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
					ElseIf TypeOf spParam.Value Is Date Then
						' Dates are written as a #...# literal in invariant culture, down to
						' ten-millionths of a second. For example, a value of 3 Jan 2020 14:05
						' gives ProductMenuPage = #01/03/2020 14:05:00.0000000#.
						lstFilter.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
					ElseIf IsNumeric(spParam.Value) Then
						' Invariant number formatting keeps the decimal point as ".", so 1.5 stays
						' "1.5" on any machine culture.
						lstFilter.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
					ElseIf TypeOf spParam.Value Is Guid Then
						' Guids are compared as a quoted string literal.
						lstFilter.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")
					Else
						' Any other value type is rejected. This includes DBNull, so a nullable
						' Param factory called without a value cannot be used as a lookup
						' criterion.
						Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType().ToString() & "' on field [" & spParam.ParameterName.Substring(1) & "]")
					End If
				Next
				' The criteria are joined with AND. With no parameters the filter is an empty
				' string, which selects all rows.
				adrRows = CType(dtTable.Select(String.Join(" AND ", lstFilter.ToArray())), clsDrPosProductMenu())
				If adrRows Is Nothing OrElse adrRows.Length = 0 Then
					Return Nothing
				End If
				' When several rows match, only the first in Select's order is returned.
				Return adrRows(0)
			Catch exThreadAbort As Threading.ThreadAbortException
				' Thread aborts are rethrown here without being logged, unlike in Delete.
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosProductMenu.LookupDataRowFromTable: Error filtering data in table ""PosProductMenu"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Works like LookupDataRowFromTable, but copies every matching row into a new PosProductMenu
	''' table. When nothing matches, an empty table is returned rather than Nothing.
	''' </summary>
	Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtPosProductMenu, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosProductMenu
		Using objTrace As New modPerformance.TraceObject
			Dim lstFilter As New List(Of String)
			Dim spParam As SqlParameter
			Dim adrRows() As clsDrPosProductMenu
			Dim drRow As clsDrPosProductMenu
			Dim dtResult As clsDtPosProductMenu
			Try
				dtResult = New clsDtPosProductMenu
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If TypeOf spParam.Value Is String Then
						lstFilter.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
					ElseIf TypeOf spParam.Value Is Boolean Then
						lstFilter.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
					ElseIf TypeOf spParam.Value Is Date Then
						lstFilter.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
					ElseIf IsNumeric(spParam.Value) Then
						lstFilter.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
					ElseIf TypeOf spParam.Value Is Guid Then
						lstFilter.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")
					Else
						Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType().ToString() & "' on field [" & spParam.ParameterName.Substring(1) & "]")
					End If
				Next
				adrRows = CType(dtTable.Select(String.Join(" AND ", lstFilter.ToArray())), clsDrPosProductMenu())
				If adrRows IsNot Nothing Then
					For Each drRow In adrRows
						' ImportRow copies the row's values and row state into dtResult, so the
						' result is separate from dtTable and editing it leaves the source rows
						' alone.
						dtResult.ImportRow(drRow)
					Next
				End If
			Catch exThreadAbort As Threading.ThreadAbortException
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosProductMenu.LookupDataTableFromTable: Error filtering data in table ""PosProductMenu"": " & ex.Message, ex)
			End Try
			' This line is reached only when the Try completed, because any failure above is
			' rethrown.
			Return dtResult
		End Using
	End Function

	''' <summary>
	''' Each Param factory names its parameter "@" plus the exact column name, which the Delete and
	''' Lookup methods rely on to build their criteria.
	''' </summary>
	Friend Shared Function ParamProductMenuGuid(ByVal guidProductMenuGuid As Guid) As SqlParameter
		Return New SqlParameter With {.ParameterName = "@ProductMenuGuid", .SqlDbType = SqlDbType.UniqueIdentifier, .Value = guidProductMenuGuid}
	End Function

	Friend Shared Function ParamProductMenuParentGuid(ByVal guidProductMenuParentGuid As Guid?) As SqlParameter
		Dim spParam As New SqlParameter
		spParam.ParameterName = "@ProductMenuParentGuid"
		spParam.SqlDbType = SqlDbType.UniqueIdentifier
		' An empty Nullable is sent as DBNull, so the column is written as SQL NULL.
		If Not guidProductMenuParentGuid.HasValue Then
			spParam.Value = DBNull.Value
		Else
			spParam.Value = guidProductMenuParentGuid
		End If
		Return spParam
	End Function

	Friend Shared Function ParamProductMenuPage(ByVal intProductMenuPage As Integer) As SqlParameter
		Return New SqlParameter With {.ParameterName = "@ProductMenuPage", .SqlDbType = SqlDbType.Int, .Value = intProductMenuPage}
	End Function

	Friend Shared Function ParamProductMenuXPos(ByVal intProductMenuXPos As Integer) As SqlParameter
		Return New SqlParameter With {.ParameterName = "@ProductMenuXPos", .SqlDbType = SqlDbType.Int, .Value = intProductMenuXPos}
	End Function

	Friend Shared Function ParamProductMenuYPos(ByVal intProductMenuYPos As Integer) As SqlParameter
		Return New SqlParameter With {.ParameterName = "@ProductMenuYPos", .SqlDbType = SqlDbType.Int, .Value = intProductMenuYPos}
	End Function

	Friend Shared Function ParamProductMenuWidth(ByVal intProductMenuWidth As Integer) As SqlParameter
		Return New SqlParameter With {.ParameterName = "@ProductMenuWidth", .SqlDbType = SqlDbType.Int, .Value = intProductMenuWidth}
	End Function

	Friend Shared Function ParamProductMenuHeight(ByVal intProductMenuHeight As Integer) As SqlParameter
		Return New SqlParameter With {.ParameterName = "@ProductMenuHeight", .SqlDbType = SqlDbType.Int, .Value = intProductMenuHeight}
	End Function

	Friend Shared Function ParamProductMenuText(ByVal strProductMenuText As String) As SqlParameter
		' Unlike ParamProductMenuFont, this passes Nothing through as the parameter value instead
		' of converting it to DBNull.
		Return New SqlParameter With {.ParameterName = "@ProductMenuText", .SqlDbType = SqlDbType.NVarChar, .Value = strProductMenuText}
	End Function

	Friend Shared Function LikeParamProductMenuText(ByVal strProductMenuText As String) As SqlParameter
		' The text is wrapped in "%" for a substring LIKE match, and LIKE wildcards in it are
		' escaped. "[" is escaped first so the brackets added by the later replacements are not
		' escaped again. For example, "50%_off" becomes "%50[%][_]off%". A Nothing argument fails
		' at Replace. The "=" clauses built in this file compare the value literally, so the
		' escapes act as pattern syntax only in SQL that uses LIKE.
		Return New SqlParameter With {.ParameterName = "@ProductMenuText", .SqlDbType = SqlDbType.NVarChar, .Value = "%" & strProductMenuText.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
	End Function

	Friend Shared Function ParamProductMenuImage(ByVal abytProductMenuImage As Byte()) As SqlParameter
		Dim spParam As New SqlParameter
		spParam.ParameterName = "@ProductMenuImage"
		spParam.SqlDbType = SqlDbType.Image
		' A Nothing array is stored as SQL NULL. Any other array, including an empty one, is sent
		' as-is.
		If abytProductMenuImage Is Nothing Then
			spParam.Value = DBNull.Value
		Else
			spParam.Value = abytProductMenuImage
		End If
		Return spParam
	End Function

	Friend Shared Function ParamProductMenuProductCode(ByVal strProductMenuProductCode As String) As SqlParameter
		Return New SqlParameter With {.ParameterName = "@ProductMenuProductCode", .SqlDbType = SqlDbType.VarChar, .Value = strProductMenuProductCode}
	End Function

	Friend Shared Function LikeParamProductMenuProductCode(ByVal strProductMenuProductCode As String) As SqlParameter
		' Uses the same wildcard escaping and "%" wrapping as LikeParamProductMenuText, but with a
		' VarChar type.
		Return New SqlParameter With {.ParameterName = "@ProductMenuProductCode", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strProductMenuProductCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
	End Function

	Friend Shared Function ParamProductMenuFont(ByVal strProductMenuFont As String) As SqlParameter
		Dim spParam As New SqlParameter
		spParam.ParameterName = "@ProductMenuFont"
		spParam.SqlDbType = SqlDbType.VarChar
		' Nothing is stored as SQL NULL. An empty string is sent as an empty value, not NULL.
		If strProductMenuFont Is Nothing Then
			spParam.Value = DBNull.Value
		Else
			spParam.Value = strProductMenuFont
		End If
		Return spParam
	End Function

	Friend Shared Function LikeParamProductMenuFont(ByVal strProductMenuFont As String) As SqlParameter
		' Uses the same escaping as the other Like factories. Unlike ParamProductMenuFont, it has
		' no Nothing check.
		Return New SqlParameter With {.ParameterName = "@ProductMenuFont", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strProductMenuFont.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
	End Function

	Friend Shared Function ParamProductMenuFontSize(ByVal decProductMenuFontSize As Decimal?) As SqlParameter
		Dim spParam As New SqlParameter
		spParam.ParameterName = "@ProductMenuFontSize"
		spParam.SqlDbType = SqlDbType.Decimal
		' Precision and scale are not set here. Only the Decimal type and the value, or DBNull,
		' are supplied.
		If Not decProductMenuFontSize.HasValue Then
			spParam.Value = DBNull.Value
		Else
			spParam.Value = decProductMenuFontSize
		End If
		Return spParam
	End Function

	''' <summary>
	''' Each of the nullable Integer factories maps an empty Nullable to DBNull and otherwise sends
	''' the value.
	''' </summary>
	Friend Shared Function ParamProductMenuFontStyle(ByVal intProductMenuFontStyle As Integer?) As SqlParameter
		Dim spParam As New SqlParameter
		spParam.ParameterName = "@ProductMenuFontStyle"
		spParam.SqlDbType = SqlDbType.Int
		If Not intProductMenuFontStyle.HasValue Then
			spParam.Value = DBNull.Value
		Else
			spParam.Value = intProductMenuFontStyle
		End If
		Return spParam
	End Function

	Friend Shared Function ParamProductMenuFontAlignment(ByVal intProductMenuFontAlignment As Integer?) As SqlParameter
		Dim spParam As New SqlParameter
		spParam.ParameterName = "@ProductMenuFontAlignment"
		spParam.SqlDbType = SqlDbType.Int
		If Not intProductMenuFontAlignment.HasValue Then
			spParam.Value = DBNull.Value
		Else
			spParam.Value = intProductMenuFontAlignment
		End If
		Return spParam
	End Function

	Friend Shared Function ParamProductMenuFontColor(ByVal intProductMenuFontColor As Integer?) As SqlParameter
		Dim spParam As New SqlParameter
		spParam.ParameterName = "@ProductMenuFontColor"
		spParam.SqlDbType = SqlDbType.Int
		If Not intProductMenuFontColor.HasValue Then
			spParam.Value = DBNull.Value
		Else
			spParam.Value = intProductMenuFontColor
		End If
		Return spParam
	End Function

	Friend Shared Function ParamProductMenuFontOutlineColor(ByVal intProductMenuFontOutlineColor As Integer?) As SqlParameter
		Dim spParam As New SqlParameter
		spParam.ParameterName = "@ProductMenuFontOutlineColor"
		spParam.SqlDbType = SqlDbType.Int
		If Not intProductMenuFontOutlineColor.HasValue Then
			spParam.Value = DBNull.Value
		Else
			spParam.Value = intProductMenuFontOutlineColor
		End If
		Return spParam
	End Function

	Friend Shared Function ParamProductMenuOutlineSize(ByVal decProductMenuOutlineSize As Decimal?) As SqlParameter
		Dim spParam As New SqlParameter
		spParam.ParameterName = "@ProductMenuOutlineSize"
		spParam.SqlDbType = SqlDbType.Decimal
		If Not decProductMenuOutlineSize.HasValue Then
			spParam.Value = DBNull.Value
		Else
			spParam.Value = decProductMenuOutlineSize
		End If
		Return spParam
	End Function

	Friend Shared Function ParamProductMenuBackgroundColor(ByVal intProductMenuBackgroundColor As Integer?) As SqlParameter
		Dim spParam As New SqlParameter
		spParam.ParameterName = "@ProductMenuBackgroundColor"
		spParam.SqlDbType = SqlDbType.Int
		If Not intProductMenuBackgroundColor.HasValue Then
			spParam.Value = DBNull.Value
		Else
			spParam.Value = intProductMenuBackgroundColor
		End If
		Return spParam
	End Function

	'  Define types for our dataset
	Partial Public Class clsDtPosProductMenu
		Inherits TypedTableBase(Of clsDrPosProductMenu)

		''' <summary>
		''' Each field backs one read-only ...Column property below. The eighteen fields follow the
		''' same column order as the Param factories above.
		''' </summary>
		Private m_dcProductMenuGuid As DataColumn
		Private m_dcProductMenuParentGuid As DataColumn
		Private m_dcProductMenuPage As DataColumn
		Private m_dcProductMenuXPos As DataColumn
		Private m_dcProductMenuYPos As DataColumn
		Private m_dcProductMenuWidth As DataColumn
		Private m_dcProductMenuHeight As DataColumn
		Private m_dcProductMenuText As DataColumn
		Private m_dcProductMenuImage As DataColumn
		Private m_dcProductMenuProductCode As DataColumn
		Private m_dcProductMenuFont As DataColumn
		Private m_dcProductMenuFontSize As DataColumn
		Private m_dcProductMenuFontStyle As DataColumn
		Private m_dcProductMenuFontAlignment As DataColumn
		Private m_dcProductMenuFontColor As DataColumn
		Private m_dcProductMenuFontOutlineColor As DataColumn
		Private m_dcProductMenuOutlineSize As DataColumn
		Private m_dcProductMenuBackgroundColor As DataColumn

		''' <summary>
		''' TableName is set before initialization. The BeginInit and EndInit calls bracket
		''' InitClass so the table completes its initialization once, after InitClass has run.
		''' </summary>
		Public Sub New()
			MyBase.New()
			Me.TableName = "PosProductMenu"
			MyBase.BeginInit()
			Me.InitClass()
			MyBase.EndInit()
		End Sub

		''' <summary>
		''' Copies table-level settings from an existing table, but not its columns or rows.
		''' CaseSensitive, Locale and Namespace are copied only when they differ from the owning
		''' DataSet's values. table.DataSet must not be Nothing, since each of those comparisons
		''' reads it.
		''' </summary>
		Friend Sub New(ByVal table As DataTable)
			MyBase.New()
			MyBase.TableName = table.TableName
			If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then MyBase.CaseSensitive = table.CaseSensitive
			If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then MyBase.Locale = table.Locale
			If (table.Namespace <> table.DataSet.Namespace) Then MyBase.Namespace = table.Namespace
			MyBase.Prefix = table.Prefix
			MyBase.MinimumCapacity = table.MinimumCapacity
		End Sub

		''' <summary>
		''' The base constructor restores the serialized table, and InitVars then runs on the
		''' restored table.
		''' </summary>
		Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
			Me.InitVars()
		End Sub

		Public ReadOnly Property ProductMenuGuidColumn() As DataColumn
			Get
				Return Me.m_dcProductMenuGuid
			End Get
		End Property

		Public ReadOnly Property ProductMenuParentGuidColumn() As DataColumn
			Get
				Return Me.m_dcProductMenuParentGuid
			End Get
		End Property

		Public ReadOnly Property ProductMenuPageColumn() As DataColumn
			Get
				Return Me.m_dcProductMenuPage
			End Get
		End Property

		Public ReadOnly Property ProductMenuXPosColumn() As DataColumn
			Get
				Return Me.m_dcProductMenuXPos
			End Get
		End Property

		Public ReadOnly Property ProductMenuYPosColumn() As DataColumn
			Get
				Return Me.m_dcProductMenuYPos
			End Get
		End Property

		Public ReadOnly Property ProductMenuWidthColumn() As DataColumn
			Get
				Return Me.m_dcProductMenuWidth
			End Get
		End Property

		Public ReadOnly Property ProductMenuHeightColumn() As DataColumn
			Get
				Return Me.m_dcProductMenuHeight
			End Get
		End Property

		Public ReadOnly Property ProductMenuTextColumn() As DataColumn
			Get
				Return Me.m_dcProductMenuText
			End Get
		End Property

		Public ReadOnly Property ProductMenuImageColumn() As DataColumn
			Get
				Return Me.m_dcProductMenuImage
			End Get
		End Property

		Public ReadOnly Property ProductMenuProductCodeColumn() As DataColumn
			Get
				Return Me.m_dcProductMenuProductCode
			End Get
		End Property

		Public ReadOnly Property ProductMenuFontColumn() As DataColumn
			Get
				Return Me.m_dcProductMenuFont
			End Get
		End Property

		Public ReadOnly Property ProductMenuFontSizeColumn() As DataColumn
			Get
				Return Me.m_dcProductMenuFontSize
			End Get
		End Property

		Public ReadOnly Property ProductMenuFontStyleColumn() As DataColumn
			Get
				Return Me.m_dcProductMenuFontStyle
			End Get
		End Property

		Public ReadOnly Property ProductMenuFontAlignmentColumn() As DataColumn
			Get
				Return Me.m_dcProductMenuFontAlignment
			End Get
		End Property

		Public ReadOnly Property ProductMenuFontColorColumn() As DataColumn
			Get
				Return Me.m_dcProductMenuFontColor
			End Get
		End Property

		Public ReadOnly Property ProductMenuFontOutlineColorColumn() As DataColumn
			Get
				Return Me.m_dcProductMenuFontOutlineColor
			End Get
		End Property

		Public ReadOnly Property ProductMenuOutlineSizeColumn() As DataColumn
			Get
				Return Me.m_dcProductMenuOutlineSize
			End Get
		End Property

		Public ReadOnly Property ProductMenuBackgroundColorColumn() As DataColumn
			Get
				Return Me.m_dcProductMenuBackgroundColor
			End Get
		End Property

		''' <summary>
		''' Returns the number of rows, including rows marked deleted, since it reads Rows.Count
		''' directly.
		''' </summary>
		Public ReadOnly Property Count() As Integer
			Get
				Return Me.Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrPosProductMenu
			Get
				' An out-of-range index throws. A row that is not a clsDrPosProductMenu would fail
				' this cast.
				Return CType(Me.Rows(index), clsDrPosProductMenu)
			End Get
		End Property

		Public Event PosProductMenuRowChanging As PosProductMenuRowChangeEventHandler

		Public Event PosProductMenuRowChanged As PosProductMenuRowChangeEventHandler

		Public Event PosProductMenuRowDeleting As PosProductMenuRowChangeEventHandler

	End Class

End Class
