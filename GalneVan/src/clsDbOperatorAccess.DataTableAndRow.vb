' Holds a typed in-memory table for operator access records, with three non-null columns (a Short
' operator code, a Long access ID and a Boolean granted flag), its matching row class and an
' event-args class for row events. The table builds its columns in InitClass, or re-binds its
' column fields by name in InitVars when the base class has already created the columns.
' LookupDataTableFromTable filters an already loaded table in memory rather than querying the
' database. It turns SqlParameters, such as those from the Param helpers, into a Select filter
' expression, then copies the matching rows into a fresh table.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbOperatorAccess

#Region "--- Non-any DataTable Class ---"
#Region "--- OperatorAccess ---"
	Public Class clsDtOperatorAccess
		Inherits TypedTableBase(Of clsDrOperatorAccess)

		Private m_dcfldOperatorCode, m_dcfldAccessID, m_dcfldOperatorAccessGranted As DataColumn

		''' <summary>
		''' BeginInit and EndInit bracket InitClass so the columns are added as one initialisation
		''' step.
		''' </summary>
		Public Sub New()
			TableName = "OperatorAccess"
			BeginInit()
			InitClass()
			EndInit()
		End Sub

		''' <summary>
		''' Copies settings from an existing table, whose DataSet must not be Nothing because it is
		''' read for each comparison; case sensitivity, locale and namespace are copied only where
		''' they differ from that DataSet's values.
		''' </summary>
		Friend Sub New(ByVal table As DataTable)
			TableName = table.TableName
			If table.CaseSensitive <> table.DataSet.CaseSensitive Then _
				CaseSensitive = table.CaseSensitive
			If table.Locale.ToString <> table.DataSet.Locale.ToString Then _
				Locale = table.Locale
			If table.Namespace <> table.DataSet.Namespace Then _
				Me.Namespace = table.Namespace
			Prefix = table.Prefix
			MinimumCapacity = table.MinimumCapacity
		End Sub

		''' <summary>
		''' The base constructor restores the columns from the stream, so InitVars only has to point
		''' the column fields at them.
		''' </summary>
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
			InitVars()
		End Sub

		Public ReadOnly Property fldOperatorCodeColumn() As DataColumn
			Get
				Return m_dcfldOperatorCode
			End Get
		End Property

		Public ReadOnly Property fldAccessIDColumn() As DataColumn
			Get
				Return m_dcfldAccessID
			End Get
		End Property

		Public ReadOnly Property fldOperatorAccessGrantedColumn() As DataColumn
			Get
				Return m_dcfldOperatorAccessGranted
			End Get
		End Property

		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		''' <summary>
		''' Casting the base row to the row class works because NewRowFromBuilder makes every row of
		''' this table a clsDrOperatorAccess.
		''' </summary>
		Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrOperatorAccess
			Get
				Return CType(Rows(index), clsDrOperatorAccess)
			End Get
		End Property

		Public Event OperatorAccessRowChanging As OperatorAccessRowChangeEventHandler
		Public Event OperatorAccessRowChanged As OperatorAccessRowChangeEventHandler
		Public Event OperatorAccessRowDeleting As OperatorAccessRowChangeEventHandler
		Public Event OperatorAccessRowDeleted As OperatorAccessRowChangeEventHandler

		Public Overloads Sub AddOperatorAccessRow(ByVal row As clsDrOperatorAccess)
			Rows.Add(row)
		End Sub

		''' <summary>
		''' Values are placed by position, so the argument order must stay the same as the column
		''' order in InitClass: operator code, access ID, granted flag.
		''' </summary>
		Public Overloads Function AddOperatorAccessRow(ByVal fldOperatorCode As Short, ByVal fldAccessID As Long, ByVal fldOperatorAccessGranted As Boolean) As clsDrOperatorAccess
			Dim rowclsDrOperatorAccess As clsDrOperatorAccess = CType(NewRow, clsDrOperatorAccess)
			Dim columnValuesArray() As Object = New Object() {fldOperatorCode, fldAccessID, fldOperatorAccessGranted}
			rowclsDrOperatorAccess.ItemArray = columnValuesArray
			Rows.Add(rowclsDrOperatorAccess)
			Return rowclsDrOperatorAccess
		End Function

		''' <summary>
		''' The base clone copies the schema into a new instance from CreateInstance; InitVars then
		''' points the column fields at the clone's own columns instead of leaving them Nothing.
		''' </summary>
		Public Overrides Function Clone() As DataTable
			Dim cln As clsDtOperatorAccess = CType(MyBase.Clone, clsDtOperatorAccess)
			cln.InitVars()
			Return cln
		End Function

		Protected Overrides Function CreateInstance() As DataTable
			Return New clsDtOperatorAccess
		End Function

		''' <summary>
		''' Looks columns up by name, so it depends on the FieldName constants matching the names
		''' used when the columns were created.
		''' </summary>
		Friend Sub InitVars()
			m_dcfldOperatorCode = Columns(FieldNamefldOperatorCode)
			m_dcfldAccessID = Columns(FieldNamefldAccessID)
			m_dcfldOperatorAccessGranted = Columns(FieldNamefldOperatorAccessGranted)
		End Sub

		''' <summary>
		''' All three columns reject DBNull, so a row can only be added once every field has a
		''' value.
		''' </summary>
		Private Sub InitClass()
			m_dcfldOperatorCode = New DataColumn(FieldNamefldOperatorCode, GetType(Short), Nothing, MappingType.Element)
			m_dcfldOperatorCode.AllowDBNull = False
			Columns.Add(m_dcfldOperatorCode)
			m_dcfldAccessID = New DataColumn(FieldNamefldAccessID, GetType(Long), Nothing, MappingType.Element)
			m_dcfldAccessID.AllowDBNull = False
			Columns.Add(m_dcfldAccessID)
			m_dcfldOperatorAccessGranted = New DataColumn(FieldNamefldOperatorAccessGranted, GetType(Boolean), Nothing, MappingType.Element)
			m_dcfldOperatorAccessGranted.AllowDBNull = False
			Columns.Add(m_dcfldOperatorAccessGranted)
		End Sub

		Public Function NewOperatorAccessRow() As clsDrOperatorAccess
			Return CType(NewRow, clsDrOperatorAccess)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New clsDrOperatorAccess(builder)
		End Function

		''' <summary>
		''' Tells the base table which row class to use when it builds row arrays, such as the array
		''' returned by Select in LookupDataTableFromTable.
		''' </summary>
		Protected Overrides Function GetRowType() As System.Type
			Return GetType(clsDrOperatorAccess)
		End Function

		''' <summary>
		''' The base handler runs first, and the typed event is raised only when at least one
		''' handler is attached; the three overrides below follow the same pattern.
		''' </summary>
		Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowChanged(e)
			If Not OperatorAccessRowChangedEvent Is Nothing Then _
				RaiseEvent OperatorAccessRowChanged(Me, New clsDtOperatorAccessRowChangeEventArgs(CType(e.Row, clsDrOperatorAccess), e.Action))
		End Sub

		Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowChanging(e)
			If Not OperatorAccessRowChangingEvent Is Nothing Then _
				RaiseEvent OperatorAccessRowChanging(Me, New clsDtOperatorAccessRowChangeEventArgs(CType(e.Row, clsDrOperatorAccess), e.Action))
		End Sub

		Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowDeleted(e)
			If Not OperatorAccessRowDeletedEvent Is Nothing Then _
				RaiseEvent OperatorAccessRowDeleted(Me, New clsDtOperatorAccessRowChangeEventArgs(CType(e.Row, clsDrOperatorAccess), e.Action))
		End Sub

		Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowDeleting(e)
			If Not OperatorAccessRowDeletingEvent Is Nothing Then _
				RaiseEvent OperatorAccessRowDeleting(Me, New clsDtOperatorAccessRowChangeEventArgs(CType(e.Row, clsDrOperatorAccess), e.Action))
		End Sub

		Public Sub RemoveOperatorAccessRow(ByVal row As clsDrOperatorAccess)
			Rows.Remove(row)
		End Sub

		Public Delegate Sub OperatorAccessRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtOperatorAccessRowChangeEventArgs)

	End Class
#End Region

#End Region

#Region "--- Non-any DataRow Class ---"
#Region "--- OperatorAccess ---"
	Public Class clsDrOperatorAccess
		Inherits DataRow

		Private m_dtOperatorAccess As clsDtOperatorAccess

		''' <summary>
		''' Caches the owning table so the property accessors can reach its column objects without a
		''' name lookup.
		''' </summary>
		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
			m_dtOperatorAccess = CType(Me.Table, clsDtOperatorAccess)
		End Sub

		''' <summary>
		''' On a row from NewOperatorAccessRow that has not been given values yet, reading this
		''' property fails in the cast because the cell still holds DBNull; the other two properties
		''' behave the same way.
		''' </summary>
		Public Property fldOperatorCode() As Short
			Get
				Return CType(Me(m_dtOperatorAccess.fldOperatorCodeColumn), Short)
			End Get
			Set(ByVal Value As Short)
				Me(m_dtOperatorAccess.fldOperatorCodeColumn) = Value
			End Set
		End Property

		Public Property fldAccessID() As Long
			Get
				Return CType(Me(m_dtOperatorAccess.fldAccessIDColumn), Long)
			End Get
			Set(ByVal Value As Long)
				Me(m_dtOperatorAccess.fldAccessIDColumn) = Value
			End Set
		End Property

		Public Property fldOperatorAccessGranted() As Boolean
			Get
				Return CType(Me(m_dtOperatorAccess.fldOperatorAccessGrantedColumn), Boolean)
			End Get
			Set(ByVal Value As Boolean)
				Me(m_dtOperatorAccess.fldOperatorAccessGrantedColumn) = Value
			End Set
		End Property

	End Class
#End Region

#End Region

#Region "--- Non-any DataRowChangedEventArgs ---"
#Region "--- OperatorAccess ---"
	Public Class clsDtOperatorAccessRowChangeEventArgs
		Inherits EventArgs

		Private eventRow As clsDrOperatorAccess
		Private eventAction As DataRowAction

		Public Sub New(ByVal row As clsDrOperatorAccess, ByVal action As DataRowAction)
			eventRow = row
			eventAction = action
		End Sub

		Public ReadOnly Property Row() As clsDrOperatorAccess
			Get
				Return eventRow
			End Get
		End Property

		Public ReadOnly Property Action() As DataRowAction
			Get
				Return eventAction
			End Get
		End Property
	End Class
#End Region

#End Region

#Region "--- Non-any Read, Insert, Update and Delete functions ---"

#Region "--- OperatorAccess ---"

	''' <summary>
	''' Each parameter name minus its leading @ is used as a column name. For example,
	''' ParamfldOperatorCode(5) and ParamfldOperatorAccessGranted(True) give "fldOperatorCode = 5
	''' AND fldOperatorAccessGranted = 'True'".
	''' </summary>
	Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtOperatorAccess, ByVal ParamArray aspParams() As SqlParameter) As clsDtOperatorAccess
		Using toLF As New modPerformance.TraceObject
			Dim lstrFilters As New List(Of String)
			Try
				' Starts with an empty table built by the parameterless constructor, so it has the
				' three columns for ImportRow to fill.
				LookupDataTableFromTable = New clsDtOperatorAccess()
				'----- Build the filter string for the OperatorAccess table
				For Each spPram As SqlParameter In aspParams
					' Each Substring(1) below relies on this check having removed exactly one
					' leading @.
					If Not spPram.ParameterName.StartsWith("@") Then _
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spPram.ParameterName)
					If TypeOf (spPram.Value) Is String Then
						' Single quotes are doubled so that a value such as O'Neil becomes
						' 'O''Neil' inside the filter literal.
						lstrFilters.Add(spPram.ParameterName.Substring(1) & " = '" & CStr(spPram.Value).Replace("'", "''") & "'")
					ElseIf TypeOf (spPram.Value) Is Boolean Then
						lstrFilters.Add(spPram.ParameterName.Substring(1) & " = '" & CStr(CBool(spPram.Value)) & "'")
					ElseIf TypeOf (spPram.Value) Is DateTime Then
						' Dates are written with the invariant culture in the #MM/dd/yyyy# form
						' that filter expressions expect, so the result does not depend on the
						' current culture.
						lstrFilters.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spPram.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spPram.Value))
					ElseIf IsNumeric(spPram.Value) Then
						' The invariant culture keeps the decimal separator a period, for example
						' 1.5 and not 1,5.
						lstrFilters.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spPram.ParameterName.Substring(1) & " = {0}", spPram.Value))
					ElseIf TypeOf (spPram.Value) Is System.Guid Then
						lstrFilters.Add(spPram.ParameterName.Substring(1) & " = '" & spPram.Value.ToString & "'")
					Else
						Throw New ApplicationException("Cannot select by data type '" & spPram.Value.GetType.ToString & "' on field [" & spPram.ParameterName.Substring(1) & "]")
					End If
				Next
				Dim adrCollection() As clsDrOperatorAccess = dtTable.Select(String.Join(" AND ", lstrFilters.ToArray()))
				If Not adrCollection Is Nothing Then
					For Each adrSingle As clsDrOperatorAccess In adrCollection
						' ImportRow copies each matching row's values into the new table, so
						' changes to the result do not touch dtTable.
						LookupDataTableFromTable.ImportRow(adrSingle)
					Next
				End If
			Catch Exc As Threading.ThreadAbortException
				Throw
			Catch Exc As Exception
				toLF.Exception(Exc)
				Throw New ApplicationException("clsDbOperatorAccess.LookupDataTableFromTable: Error filtering data in table ""OperatorAccess"": " & Exc.Message, Exc)
			End Try
		End Using
	End Function

	''' <summary>
	''' The @ prefix and SmallInt type match what LookupDataTableFromTable strips and the Short
	''' column type; the two helpers below pair BigInt with Long and Bit with Boolean in the same
	''' way.
	''' </summary>
	Friend Shared Function ParamfldOperatorCode(ByVal shtfldOperatorCode As Short) As SqlParameter
		Return New SqlParameter With {
			.ParameterName = "@fldOperatorCode",
			.SqlDbType = SqlDbType.SmallInt,
			.Value = shtfldOperatorCode
			}
	End Function

	Friend Shared Function ParamfldAccessID(ByVal lngfldAccessID As Long) As SqlParameter
		Return New SqlParameter With {
			.ParameterName = "@fldAccessID",
			.SqlDbType = SqlDbType.BigInt,
			.Value = lngfldAccessID
			}
	End Function

	Friend Shared Function ParamfldOperatorAccessGranted(ByVal blnfldOperatorAccessGranted As Boolean) As SqlParameter
		Return New SqlParameter With {
			.ParameterName = "@fldOperatorAccessGranted",
			.SqlDbType = SqlDbType.Bit,
			.Value = blnfldOperatorAccessGranted
			}
	End Function

#End Region

#End Region

End Class
