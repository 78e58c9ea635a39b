' Filters an in-memory wastage-reason table using SqlParameter values, defines the typed
' DataTable, DataRow and row-change event-args classes behind it, and builds the SqlParameters for
' its three columns. The lookup methods turn each parameter into a DataTable.Select filter term,
' such as "WastageReasonID = 5", and join the terms with AND. As a result, the objects returned by
' the Param functions can also filter rows already held in memory. The typed table creates its
' columns in InitClass and keeps them in fields. InitVars finds those columns again by name after
' cloning or deserialization. Each row holds a reference to its table and reads its values through
' that table's column fields.
Imports System.Data.SqlClient
Imports Valtatia.Logging

Partial Public NotInheritable Class clsDbPosWastageReason

#Region " Data Retrieval "

	''' <summary>
	''' Returns the first row that matches every parameter, or Nothing. For example,
	''' ParamWastageReasonID(5) and ParamEnabled(True) produce the filter "WastageReasonID = 5 AND
	''' Enabled = True".
	''' </summary>
	Friend Shared Function LookupDataRowFromTable(dtTable As clsDtPosWastageReason, ParamArray aspParams As SqlParameter()) As clsDrPosWastageReason
		Using trcObj As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim aryWhere As New List(Of String)

			Try
				For Each spParam In aspParams

					' The column name is the parameter name with its first character cut off by
					' Substring(1), so that character must be the '@'.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					' The String test comes before IsNumeric, so a numeric-looking string such as
					' "12" is still written as a quoted literal.
					If TypeOf spParam.Value Is String Then
						' Single quotes are doubled so that the filter literal stays closed, for
						' example "Bob's" becomes 'Bob''s'.
						aryWhere.Add(spParam.ParameterName.Substring(1) & " = '" & CType(spParam.Value, String).Replace("'", "''") & "'")
					ElseIf TypeOf spParam.Value Is Boolean Then
						aryWhere.Add(spParam.ParameterName.Substring(1) & " = " & CType(spParam.Value, Boolean).ToString)
					ElseIf TypeOf spParam.Value Is Date Then
						' Select expressions mark dates with #. The invariant month-first format
						' means the filter does not depend on the current culture.
						aryWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
					ElseIf IsNumeric(spParam.Value) Then
						' The invariant number format writes the decimal separator as a period, so
						' 1.5 never appears as 1,5.
						aryWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
					ElseIf TypeOf spParam.Value Is Guid Then
						aryWhere.Add(spParam.ParameterName.Substring(1) & " = '" & CType(spParam.Value, Guid).ToString & "'")
					Else
						' Any other value type, including DBNull, ends up here.
						Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
					End If

				Next

				' With no parameters the joined filter is empty, and Select then returns every
				' row, so the first row of the table comes back. Select builds its array through
				' GetRowType, which is why it can be assigned to a typed-row array.
				Dim aryDataRows As clsDrPosWastageReason() = dtTable.Select(String.Join(" AND ", aryWhere.ToArray))

				If aryDataRows Is Nothing OrElse aryDataRows.Length = 0 Then Return Nothing

				Return aryDataRows(0)


			Catch tae As Threading.ThreadAbortException
				' The thread abort passes through unchanged, without being logged or wrapped.
				Throw

			Catch ex As Exception
				' Errors are logged and then wrapped together with the method and table name. This
				' includes the validation exceptions thrown above.
				trcObj.Exception(ex)
				Throw New ApplicationException("clsDbPosWastageReason.LookupDataRowFromTable: Error filtering data in table ""PosWastageReason"": " & ex.Message, ex)
			End Try

		End Using
	End Function

	''' <summary>
	''' Uses the same filter building as LookupDataRowFromTable, but copies every matching row into
	''' a new table. When nothing matches, the caller gets an empty table rather than Nothing.
	''' </summary>
	Friend Shared Function LookupDataTableFromTable(dtTable As clsDtPosWastageReason, ParamArray aspParams As SqlParameter()) As clsDtPosWastageReason
		Using trcObj As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim aryWhere As New List(Of String)

			Try
				Dim dtNew As New clsDtPosWastageReason

				For Each spParam In aspParams

					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					If TypeOf spParam.Value Is String Then
						aryWhere.Add(spParam.ParameterName.Substring(1) & " = '" & CType(spParam.Value, String).Replace("'", "''") & "'")
					ElseIf TypeOf spParam.Value Is Boolean Then
						aryWhere.Add(spParam.ParameterName.Substring(1) & " = " & CType(spParam.Value, Boolean).ToString)
					ElseIf TypeOf spParam.Value Is Date Then
						aryWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
					ElseIf IsNumeric(spParam.Value) Then
						aryWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
					ElseIf TypeOf spParam.Value Is Guid Then
						aryWhere.Add(spParam.ParameterName.Substring(1) & " = '" & CType(spParam.Value, Guid).ToString & "'")
					Else
						Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
					End If

				Next

				Dim aryDataRows As clsDrPosWastageReason() = dtTable.Select(String.Join(" AND ", aryWhere.ToArray))

				If aryDataRows IsNot Nothing Then
					For Each drData In aryDataRows
						' ImportRow copies the row's values and row state into dtNew, so the rows
						' returned are separate from the source table.
						dtNew.ImportRow(drData)
					Next
				End If

				Return dtNew

			Catch tae As Threading.ThreadAbortException
				Throw

			Catch ex As Exception
				trcObj.Exception(ex)
				Throw New ApplicationException("clsDbPosWastageReason.LookupDataTableFromTable: Error filtering data in table ""PosWastageReason"": " & ex.Message, ex)
			End Try
		End Using
	End Function

#End Region

#Region " Data Row and Column definitions "

	Public Class clsDtPosWastageReason : Inherits TypedTableBase(Of clsDrPosWastageReason)

#Region " Table and Column declarations "

		Private m_dcWastageReasonID As DataColumn
		Private m_dcText As DataColumn
		Private m_dcEnabled As DataColumn
#End Region

#Region " Constructors "
		Public Sub New()
			MyBase.New()
			TableName = "PosWastageReason"
			' InitClass runs between BeginInit and EndInit, so the columns are added while the
			' table is in its initialising state.
			BeginInit()
			InitClass()
			EndInit()
		End Sub

		''' <summary>
		''' Copies settings from an existing table but no columns. The table must belong to a
		''' DataSet, because its settings are compared with the DataSet's own.
		''' </summary>
		Friend Sub New(table As DataTable)
			TableName = table.TableName
			If table.CaseSensitive <> table.DataSet.CaseSensitive Then CaseSensitive = table.CaseSensitive
			If table.Locale.ToString <> table.DataSet.Locale.ToString Then Locale = table.Locale
			If table.Namespace <> table.DataSet.Namespace Then Me.Namespace = table.Namespace
			Prefix = table.Prefix
			MinimumCapacity = table.MinimumCapacity
		End Sub

		Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
			' The base constructor restores the columns, and InitVars then points the column
			' fields at them.
			InitVars()
		End Sub

#End Region

#Region " Public properties: cursor, columns, rows "
		Public ReadOnly Property WastageReasonIDColumn() As DataColumn
			Get
				Return m_dcWastageReasonID
			End Get
		End Property

		Public ReadOnly Property TextColumn() As DataColumn
			Get
				Return m_dcText
			End Get
		End Property

		Public ReadOnly Property EnabledColumn() As DataColumn
			Get
				Return m_dcEnabled
			End Get
		End Property

		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Default Public ReadOnly Property Item(index As Integer) As clsDrPosWastageReason
			Get
				Return CType(Rows(index), clsDrPosWastageReason)
			End Get
		End Property

		Public Event PosWastageReasonRowChanging As PosWastageReasonRowChangeEventHandler
		Public Event PosWastageReasonRowChanged As PosWastageReasonRowChangeEventHandler
		Public Event PosWastageReasonRowDeleting As PosWastageReasonRowChangeEventHandler
		Public Event PosWastageReasonRowDeleted As PosWastageReasonRowChangeEventHandler

		Public Overloads Sub AddPosWastageReasonRow(row As clsDrPosWastageReason)
			Rows.Add(row)
		End Sub

		''' <summary>
		''' The values must follow the column order set in InitClass: ID, Text, Enabled.
		''' </summary>
		Public Overloads Function AddPosWastageReasonRow(WastageReasonID As Integer, Text As String, Enabled As Boolean) As clsDrPosWastageReason
			Dim rowPosWastageReason As clsDrPosWastageReason = CType(NewRow(), clsDrPosWastageReason)
			Dim aValues() As Object = {WastageReasonID, Text, Enabled}

			rowPosWastageReason.ItemArray = aValues
			Rows.Add(rowPosWastageReason)
			Return rowPosWastageReason
		End Function
#End Region

		Public Overrides Function Clone() As System.Data.DataTable
			Dim cln As clsDtPosWastageReason = CType(MyBase.Clone(), clsDtPosWastageReason)
			' The clone gets its own columns, so InitVars is called to stop the fields pointing at
			' the original table's columns.
			cln.InitVars()
			Return cln
		End Function

		''' <summary>
		''' The base Clone creates its copy through this method, which is why the cast in Clone
		''' succeeds.
		''' </summary>
		Protected Overrides Function CreateInstance() As System.Data.DataTable
			Return New clsDtPosWastageReason
		End Function

		Friend Sub InitVars()
			' The columns are found by the same names InitClass used when it created them.
			m_dcWastageReasonID = MyBase.Columns(FieldNameWastageReasonID)
			m_dcText = MyBase.Columns(FieldNameText)
			m_dcEnabled = MyBase.Columns(FieldNameEnabled)
		End Sub

		Private Sub InitClass()
			' None of the three columns allows DBNull, so a row added without a value for one of
			' them is rejected.
			m_dcWastageReasonID = New DataColumn(FieldNameWastageReasonID, GetType(Integer), Nothing, MappingType.Element)
			m_dcWastageReasonID.AllowDBNull = False
			MyBase.Columns.Add(m_dcWastageReasonID)

			m_dcText = New DataColumn(FieldNameText, GetType(String), Nothing, MappingType.Element)
			m_dcText.AllowDBNull = False
			MyBase.Columns.Add(m_dcText)

			m_dcEnabled = New DataColumn(FieldNameEnabled, GetType(Boolean), Nothing, MappingType.Element)
			m_dcEnabled.AllowDBNull = False
			MyBase.Columns.Add(m_dcEnabled)

		End Sub

		Public Function NewPosWastageReasonRow() As clsDrPosWastageReason
			Return CType(NewRow(), clsDrPosWastageReason)
		End Function

		''' <summary>
		''' NewRow goes through this method, so every row created by the table is a
		''' clsDrPosWastageReason. The casts in AddPosWastageReasonRow and NewPosWastageReasonRow
		''' depend on this.
		''' </summary>
		Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
			Return New clsDrPosWastageReason(builder)
		End Function

		Protected Overrides Function GetRowType() As Type
			Return GetType(clsDrPosWastageReason)
		End Function

		Protected Overrides Sub OnRowChanged(e As DataRowChangeEventArgs)
			MyBase.OnRowChanged(e)
			' The typed event is raised only after the base handling, and only when there are
			' subscribers. The same pattern is used for the other three row events.
			If (Not (PosWastageReasonRowChangedEvent) Is Nothing) Then
				RaiseEvent PosWastageReasonRowChanged(Me, New clsDtPosWastageReasonRowChangeEventArgs(CType(e.Row, clsDrPosWastageReason), e.Action))
			End If
		End Sub

		Protected Overrides Sub OnRowChanging(e As DataRowChangeEventArgs)
			MyBase.OnRowChanging(e)
			If (Not (PosWastageReasonRowChangingEvent) Is Nothing) Then
				RaiseEvent PosWastageReasonRowChanging(Me, New clsDtPosWastageReasonRowChangeEventArgs(CType(e.Row, clsDrPosWastageReason), e.Action))
			End If
		End Sub

		Protected Overrides Sub OnRowDeleted(e As DataRowChangeEventArgs)
			MyBase.OnRowDeleted(e)
			If (Not (PosWastageReasonRowDeletedEvent) Is Nothing) Then
				RaiseEvent PosWastageReasonRowDeleted(Me, New clsDtPosWastageReasonRowChangeEventArgs(CType(e.Row, clsDrPosWastageReason), e.Action))
			End If
		End Sub

		Protected Overrides Sub OnRowDeleting(e As DataRowChangeEventArgs)
			MyBase.OnRowDeleting(e)
			If (Not (PosWastageReasonRowDeletingEvent) Is Nothing) Then
				RaiseEvent PosWastageReasonRowDeleting(Me, New clsDtPosWastageReasonRowChangeEventArgs(CType(e.Row, clsDrPosWastageReason), e.Action))
			End If
		End Sub

		Public Sub RemovePosWastageReasonRow(row As clsDrPosWastageReason)
			Rows.Remove(row)
		End Sub

		Public Delegate Sub PosWastageReasonRowChangeEventHandler(sender As Object, e As clsDtPosWastageReasonRowChangeEventArgs)

	End Class

	Public Class clsDrPosWastageReason : Inherits DataRow

#Region " Table definition variables "
		Private m_dtPosWastageReason As clsDtPosWastageReason
#End Region

#Region " Constructors "
		Friend Sub New(rb As DataRowBuilder)
			MyBase.New(rb)
			' The owning table is captured once, and the properties below read and write through
			' its column fields.
			m_dtPosWastageReason = CType(Table, clsDtPosWastageReason)
		End Sub
#End Region

#Region " Public properties: row and column values "

		Public Property WastageReasonID() As Integer
			Get
				Return CType(Me(m_dtPosWastageReason.WastageReasonIDColumn), Integer)
			End Get
			Set(value As Integer)
				Me(m_dtPosWastageReason.WastageReasonIDColumn) = value
			End Set
		End Property

		Public Property Text() As String
			Get
				Return CType(Me(m_dtPosWastageReason.TextColumn), String)
			End Get
			Set(value As String)
				Me(m_dtPosWastageReason.TextColumn) = value
			End Set
		End Property

		Public Property Enabled() As Boolean
			Get
				Return CType(Me(m_dtPosWastageReason.EnabledColumn), Boolean)
			End Get
			Set(value As Boolean)
				Me(m_dtPosWastageReason.EnabledColumn) = value
			End Set
		End Property

#End Region

	End Class

	''' <summary>
	''' Carries the typed row and the DataRowAction to handlers of the four row events.
	''' </summary>
	Public Class clsDtPosWastageReasonRowChangeEventArgs : Inherits EventArgs
		Private eventRow As clsDrPosWastageReason
		Private eventAction As DataRowAction

		Public Sub New(row As clsDrPosWastageReason, action As DataRowAction)
			MyBase.New()
			eventRow = row
			eventAction = action
		End Sub

		Public ReadOnly Property Row As clsDrPosWastageReason
			Get
				Return eventRow
			End Get
		End Property

		Public ReadOnly Property Action As DataRowAction
			Get
				Return eventAction
			End Get
		End Property
	End Class
#End Region

#Region " Parameters "

	Friend Shared Function ParamWastageReasonID(intWastageReasonID As Integer) As SqlParameter
		Return New SqlParameter With {
			.ParameterName = "@WastageReasonID",
			.SqlDbType = SqlDbType.Int,
			.Value = intWastageReasonID
		}
	End Function

	Friend Shared Function ParamText(strText As String) As SqlParameter
		Return New SqlParameter With {
			.ParameterName = "@Text",
			.SqlDbType = SqlDbType.NVarChar,
			.Value = strText
		}
	End Function

	''' <summary>
	''' Wraps the text in % for a contains-style match and escapes the LIKE wildcards with brackets.
	''' "[" is replaced first so that the brackets added later are not escaped again, for example
	''' "50%_off" becomes "%50[%][_]off%".
	''' </summary>
	Friend Shared Function LikeParamText(strText As String) As SqlParameter
		Return New SqlParameter With {
			.ParameterName = "@Text",
			.SqlDbType = SqlDbType.NVarChar,
			.Value = "%" & strText.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
		}
	End Function

	''' <summary>
	''' A Boolean is sent as SQL Bit.
	''' </summary>
	Friend Shared Function ParamEnabled(blnEnabled As Boolean) As SqlParameter
		Return New SqlParameter With {
			.ParameterName = "@Enabled",
			.SqlDbType = SqlDbType.Bit,
			.Value = blnEnabled
		}
	End Function

#End Region

End Class
