' Defines a typed DataTable of denomination rows with four non-null columns: DenominationID, Name,
' Value and SortIndex. The column fields are set one of two ways: InitClass creates and adds the
' columns for a new table, and InitVars looks up existing columns by name after deserialization or
' Clone. NewRowFromBuilder and GetRowType make DataTable produce clsDrPosTillCountDenominations
' rows. The OnRow overrides re-raise the base row events as typed events.
Option Strict On
Option Explicit On

Imports System.Runtime.Serialization


Partial Public NotInheritable Class clsDbPosTillCountDenominations
	Public Class clsDtPosTillCountDenominations
		Inherits TypedTableBase(Of clsDrPosTillCountDenominations)


		''' <summary>
		''' These cached column references back the typed row properties, and they stay Nothing
		''' until InitClass or InitVars runs.
		''' </summary>
		Private m_dcDenominationID As DataColumn

		Private m_dcName As DataColumn

		Private m_dcValue As DataColumn

		Private m_dcSortIndex As DataColumn

		''' <summary>
		''' During deserialization the base rebuilds the columns from the stream, and then InitVars
		''' binds the fields to them by name.
		''' </summary>
		Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

			MyBase.New(info, context)

			Me.InitVars()

		End Sub

		Public ReadOnly Property DenominationIDColumn() As DataColumn
			Get
				Return m_dcDenominationID
			End Get
		End Property

		Public ReadOnly Property NameColumn() As DataColumn
			Get
				Return m_dcName
			End Get
		End Property

		Public ReadOnly Property ValueColumn() As DataColumn
			Get
				Return m_dcValue
			End Get
		End Property

		Public ReadOnly Property SortIndexColumn() As DataColumn
			Get
				Return m_dcSortIndex
			End Get
		End Property

		''' <summary>
		''' Counts every entry in Rows, including rows marked deleted whose changes have not been
		''' accepted.
		''' </summary>
		Public ReadOnly Property Count() As Integer
			Get
				Return Me.Rows.Count()
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrPosTillCountDenominations
			Get
				Return DirectCast(Me.Rows(index), clsDrPosTillCountDenominations)
			End Get
		End Property

		Public Event PosTillCountDenominationsRowChanging As PosTillCountDenominationsRowChangeEventHandler

		Public Event PosTillCountDenominationsRowChanged As PosTillCountDenominationsRowChangeEventHandler

		Public Event PosTillCountDenominationsRowDeleting As PosTillCountDenominationsRowChangeEventHandler

		Public Event PosTillCountDenominationsRowDeleted As PosTillCountDenominationsRowChangeEventHandler

		Public Sub New()

			Me.TableName = "PosTillCountDenominations"
			Me.BeginInit()
			Me.InitClass()
			Me.EndInit()

		End Sub

		''' <summary>
		''' Copies naming and behaviour settings from an existing table, taking CaseSensitive,
		''' Locale and Namespace only where that table differs from its DataSet. It reads
		''' table.DataSet, so the source table must belong to a DataSet.
		''' </summary>
		Friend Sub New(ByVal table As DataTable)

			Me.TableName = table.TableName
			If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
				Me.CaseSensitive = table.CaseSensitive
			End If
			If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
				Me.Locale = table.Locale
			End If
			If (table.Namespace <> table.DataSet.Namespace) Then
				Me.Namespace = table.Namespace
			End If
			Me.Prefix = table.Prefix
			Me.MinimumCapacity = table.MinimumCapacity

		End Sub

		Public Sub AddPosTillCountDenominationsRow(ByVal row As clsDrPosTillCountDenominations)

			Me.Rows.Add(row)

		End Sub

		''' <summary>
		''' ItemArray fills the cells in the column order set by InitClass, so the argument order
		''' must stay DenominationID, Name, Value, SortIndex. Name must not be Nothing, because
		''' every column disallows nulls.
		''' </summary>
		Public Function AddPosTillCountDenominationsRow(ByVal DenominationID As Integer, ByVal Name As String, ByVal Value As Decimal, ByVal SortIndex As Integer) As clsDrPosTillCountDenominations

			Dim rowPosTillCountDenominationsRow As clsDrPosTillCountDenominations = DirectCast(Me.NewRow, clsDrPosTillCountDenominations)

			Dim columnValuesArray() As Object = New Object() {DenominationID, Name, Value, SortIndex}

			rowPosTillCountDenominationsRow.ItemArray = columnValuesArray

			Me.Rows.Add(rowPosTillCountDenominationsRow)

			Return rowPosTillCountDenominationsRow

		End Function

		Public Overrides Function Clone() As DataTable

			Dim ttClone As clsDtPosTillCountDenominations
			' MyBase.Clone builds the copy through CreateInstance and copies the schema, and
			' InitVars then points the clone's fields at its own columns.
			ttClone = DirectCast(MyBase.Clone, clsDtPosTillCountDenominations)

			ttClone.InitVars()

			Return ttClone

		End Function

		''' <summary>
		''' The base class calls this whenever it needs a new empty table of this type, for example
		''' inside Clone.
		''' </summary>
		Protected Overrides Function CreateInstance() As DataTable

			Return New clsDtPosTillCountDenominations

		End Function

		Friend Sub InitVars()

			' Columns are found by the same field-name constants InitClass used to create them, so
			' those names must match.
			Me.m_dcDenominationID = Me.Columns(clsDbPosTillCountDenominations.FieldNameDenominationID)

			Me.m_dcName = Me.Columns(clsDbPosTillCountDenominations.FieldNameName)

			Me.m_dcValue = Me.Columns(clsDbPosTillCountDenominations.FieldNameValue)

			Me.m_dcSortIndex = Me.Columns(clsDbPosTillCountDenominations.FieldNameSortIndex)

		End Sub

		Private Sub InitClass()

			' Each column has no default value and has AllowDBNull off, so a row needs all four
			' values before it can be added.
			Me.m_dcDenominationID = New DataColumn(clsDbPosTillCountDenominations.FieldNameDenominationID, GetType(Integer), Nothing, MappingType.Element)
			Me.m_dcDenominationID.AllowDBNull = False
			Me.Columns.Add(Me.m_dcDenominationID)

			Me.m_dcName = New DataColumn(clsDbPosTillCountDenominations.FieldNameName, GetType(String), Nothing, MappingType.Element)
			Me.m_dcName.AllowDBNull = False
			Me.Columns.Add(Me.m_dcName)

			Me.m_dcValue = New DataColumn(clsDbPosTillCountDenominations.FieldNameValue, GetType(Decimal), Nothing, MappingType.Element)
			Me.m_dcValue.AllowDBNull = False
			Me.Columns.Add(Me.m_dcValue)

			Me.m_dcSortIndex = New DataColumn(clsDbPosTillCountDenominations.FieldNameSortIndex, GetType(Integer), Nothing, MappingType.Element)
			Me.m_dcSortIndex.AllowDBNull = False
			Me.Columns.Add(Me.m_dcSortIndex)

		End Sub

		Public Function NewPosTillCountDenominationsRow() As clsDrPosTillCountDenominations

			Return DirectCast(Me.NewRow, clsDrPosTillCountDenominations)

		End Function

		''' <summary>
		''' Makes NewRow return the typed row, which the DirectCasts in
		''' NewPosTillCountDenominationsRow and AddPosTillCountDenominationsRow depend on.
		''' </summary>
		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow

			Return New clsDrPosTillCountDenominations(builder)

		End Function

		''' <summary>
		''' DataTable uses this type for the row arrays it creates, which lets the lookups
		''' DirectCast Select results to clsDrPosTillCountDenominations().
		''' </summary>
		Protected Overrides Function GetRowType() As System.Type

			Return GetType(clsDrPosTillCountDenominations)

		End Function

		Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)

			MyBase.OnRowChanged(e)
			' PosTillCountDenominationsRowChangedEvent is the event's delegate field. Testing it
			' means the typed args are built only when a handler is attached, and only after the
			' base handlers have run.
			If (Not (Me.PosTillCountDenominationsRowChangedEvent) Is Nothing) Then
				RaiseEvent PosTillCountDenominationsRowChanged(Me, New clsDtPosTillCountDenominationsRowChangeEventArgs(DirectCast(e.Row, clsDrPosTillCountDenominations), e.Action))
			End If

		End Sub

		Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)

			MyBase.OnRowChanging(e)
			If (Not (Me.PosTillCountDenominationsRowChangingEvent) Is Nothing) Then
				RaiseEvent PosTillCountDenominationsRowChanging(Me, New clsDtPosTillCountDenominationsRowChangeEventArgs(DirectCast(e.Row, clsDrPosTillCountDenominations), e.Action))
			End If

		End Sub

		Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)

			MyBase.OnRowDeleted(e)
			If (Not (Me.PosTillCountDenominationsRowDeletedEvent) Is Nothing) Then
				RaiseEvent PosTillCountDenominationsRowDeleted(Me, New clsDtPosTillCountDenominationsRowChangeEventArgs(DirectCast(e.Row, clsDrPosTillCountDenominations), e.Action))
			End If

		End Sub

		Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)

			MyBase.OnRowDeleting(e)
			If (Not (Me.PosTillCountDenominationsRowDeletingEvent) Is Nothing) Then
				RaiseEvent PosTillCountDenominationsRowDeleting(Me, New clsDtPosTillCountDenominationsRowChangeEventArgs(DirectCast(e.Row, clsDrPosTillCountDenominations), e.Action))
			End If

		End Sub

		Public Sub RemovePosTillCountDenominationsRow(ByVal row As clsDrPosTillCountDenominations)

			' Rows.Remove takes the row out of the collection entirely instead of marking it
			' deleted, so no pending deletion is left in the table.
			Me.Rows.Remove(row)

		End Sub


		''' <summary>
		''' This is the handler signature for all four typed events, and the args are built from the
		''' typed row and the DataRowAction.
		''' </summary>
		Public Delegate Sub PosTillCountDenominationsRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPosTillCountDenominationsRowChangeEventArgs)
	End Class

End Class
