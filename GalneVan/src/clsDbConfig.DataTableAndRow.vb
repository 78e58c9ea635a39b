' A strongly typed DataTable and DataRow pair for the Config table with three string columns, plus
' shared methods that read and write that table directly through SqlClient. The table class builds
' its columns in InitClass when created fresh, or rebinds its cached column fields through
' InitVars after cloning or deserialization. Rows read and write their values through those cached
' columns of their owning table. Base row-change notifications are raised again as typed events
' that carry clsDrConfig. GetDictionary loads every key/value pair with upper-cased keys, while
' SetValue and InsertValue either open their own connection from g_strConnectionString or use a
' caller's connection, which they leave open.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbConfig


	Public Class clsDtConfig
		Inherits TypedTableBase(Of clsDrConfig)

		''' <summary>
		''' Cached column references that the row accessors depend on; they stay Nothing until
		''' InitClass or InitVars assigns them.
		''' </summary>
		Private m_dcfldConfigKey As DataColumn
		Private m_dcfldConfigValue As DataColumn
		Private m_dcConfigDescription As DataColumn

		''' <summary>
		''' BeginInit/EndInit bracket column creation so the table is set up as one initialization
		''' step.
		''' </summary>
		Public Sub New()
			MyBase.New()
			Me.TableName = "Config"
			Me.BeginInit()
			Me.InitClass()
			Me.EndInit()
		End Sub

		''' <summary>
		''' Copies table-level settings only where they differ from the source's DataSet, so
		''' table.DataSet must not be Nothing. No columns are created and InitVars is not called
		''' here, so the column properties return Nothing until InitVars runs.
		''' </summary>
		Friend Sub New(ByVal table As DataTable)
			MyBase.New()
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

		''' <summary>
		''' The base constructor restores the serialized columns, and InitVars then looks them up by
		''' name to refill the cached fields.
		''' </summary>
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
			Me.InitVars()
		End Sub

		Public ReadOnly Property fldConfigKeyColumn() As DataColumn
			Get
				Return Me.m_dcfldConfigKey
			End Get
		End Property

		Public ReadOnly Property fldConfigValueColumn() As DataColumn
			Get
				Return Me.m_dcfldConfigValue
			End Get
		End Property

		Public ReadOnly Property ConfigDescriptionColumn() As DataColumn
			Get
				Return Me.m_dcConfigDescription
			End Get
		End Property

		Public ReadOnly Property Count() As Integer
			Get
				Return Me.Rows.Count
			End Get
		End Property

		''' <summary>
		''' Casts the stored row; this relies on NewRowFromBuilder so that every row in this table
		''' is a clsDrConfig.
		''' </summary>
		Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrConfig
			Get
				Return CType(Me.Rows(index), clsDrConfig)
			End Get
		End Property

		Public Event ConfigRowChanging As ConfigRowChangeEventHandler
		Public Event ConfigRowChanged As ConfigRowChangeEventHandler
		Public Event ConfigRowDeleting As ConfigRowChangeEventHandler
		Public Event ConfigRowDeleted As ConfigRowChangeEventHandler

		Public Overloads Sub AddConfigRow(ByVal row As clsDrConfig)
			Me.Rows.Add(row)
		End Sub

		''' <summary>
		''' ItemArray is positional, so the values must follow the column order set in InitClass:
		''' key, value, description. The key column has AllowDBNull False, so a row with no key is
		''' rejected.
		''' </summary>
		Public Overloads Function AddConfigRow(ByVal fldConfigKey As String, ByVal fldConfigValue As String, ByVal ConfigDescription As String) As clsDrConfig
			Dim rowclsDrConfig As clsDrConfig = CType(Me.NewRow, clsDrConfig)
			Dim columnValuesArray() As Object = New Object() {fldConfigKey, fldConfigValue, ConfigDescription}
			rowclsDrConfig.ItemArray = columnValuesArray
			Me.Rows.Add(rowclsDrConfig)
			Return rowclsDrConfig
		End Function

		''' <summary>
		''' The base Clone creates the copy through CreateInstance and copies the column schema, but
		''' the copy's cached fields still need InitVars to point at its own columns.
		''' </summary>
		Public Overrides Function Clone() As DataTable
			Dim cln As clsDtConfig = CType(MyBase.Clone, clsDtConfig)
			cln.InitVars()
			Return cln
		End Function

		Protected Overrides Function CreateInstance() As DataTable
			Return New clsDtConfig
		End Function

		''' <summary>
		''' Columns are found by the name constants of clsDbConfig. A column that is missing under
		''' that name leaves its field Nothing.
		''' </summary>
		Friend Sub InitVars()
			Me.m_dcfldConfigKey = MyBase.Columns(clsDbConfig.FieldNamefldConfigKey)
			Me.m_dcfldConfigValue = MyBase.Columns(clsDbConfig.FieldNamefldConfigValue)
			Me.m_dcConfigDescription = MyBase.Columns(clsDbConfig.FieldNameConfigDescription)
		End Sub

		''' <summary>
		''' The order in which columns are added here fixes the ItemArray order used by
		''' AddConfigRow.
		''' </summary>
		Private Sub InitClass()
			Me.m_dcfldConfigKey = New DataColumn(clsDbConfig.FieldNamefldConfigKey, GetType(System.String), Nothing, System.Data.MappingType.Element)
			Me.m_dcfldConfigKey.AllowDBNull = False
			MyBase.Columns.Add(Me.m_dcfldConfigKey)
			Me.m_dcfldConfigValue = New DataColumn(clsDbConfig.FieldNamefldConfigValue, GetType(System.String), Nothing, System.Data.MappingType.Element)
			Me.m_dcfldConfigValue.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcfldConfigValue)
			Me.m_dcConfigDescription = New DataColumn(clsDbConfig.FieldNameConfigDescription, GetType(System.String), Nothing, System.Data.MappingType.Element)
			Me.m_dcConfigDescription.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcConfigDescription)
		End Sub

		Public Function NewConfigRow() As clsDrConfig
			Return CType(Me.NewRow, clsDrConfig)
		End Function

		''' <summary>
		''' This override makes NewRow and the row builders produce clsDrConfig, which the casts in
		''' this class depend on.
		''' </summary>
		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New clsDrConfig(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(clsDrConfig)
		End Function

		Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowChanged(e)
			' The base handler runs first. The typed event is raised only when a handler is
			' attached, with VB's hidden ConfigRowChangedEvent backing field used as the check.
			If (Not (Me.ConfigRowChangedEvent) Is Nothing) Then
				RaiseEvent ConfigRowChanged(Me, New clsDtConfigRowChangeEventArgs(CType(e.Row, clsDrConfig), e.Action))
			End If

		End Sub

		Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowChanging(e)
			If (Not (Me.ConfigRowChangingEvent) Is Nothing) Then
				RaiseEvent ConfigRowChanging(Me, New clsDtConfigRowChangeEventArgs(CType(e.Row, clsDrConfig), e.Action))
			End If

		End Sub

		Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowDeleted(e)
			If (Not (Me.ConfigRowDeletedEvent) Is Nothing) Then
				RaiseEvent ConfigRowDeleted(Me, New clsDtConfigRowChangeEventArgs(CType(e.Row, clsDrConfig), e.Action))
			End If

		End Sub

		Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowDeleting(e)
			If (Not (Me.ConfigRowDeletingEvent) Is Nothing) Then
				RaiseEvent ConfigRowDeleting(Me, New clsDtConfigRowChangeEventArgs(CType(e.Row, clsDrConfig), e.Action))
			End If

		End Sub

		Public Sub RemoveConfigRow(ByVal row As clsDrConfig)
			Me.Rows.Remove(row)
		End Sub

		Public Delegate Sub ConfigRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtConfigRowChangeEventArgs)

	End Class

	Public Class clsDrConfig
		Inherits DataRow

		Private m_dtConfig As clsDtConfig

		''' <summary>
		''' Each row caches its owning typed table at construction so that its properties can reach
		''' the column fields.
		''' </summary>
		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
			Me.m_dtConfig = CType(Me.Table, clsDtConfig)
		End Sub

		Public Property fldConfigKey() As String
			Get
				' No DBNull guard is needed here because the key column does not allow nulls.
				Return CType(Me(Me.m_dtConfig.fldConfigKeyColumn), String)
			End Get
			Set(ByVal value As String)
				Me(Me.m_dtConfig.fldConfigKeyColumn) = value
			End Set
		End Property

		Public Property fldConfigValue() As String
			Get
				' Casting DBNull to String throws InvalidCastException, which is rethrown as
				' StrongTypingException. Callers should test IsfldConfigValueNull first.
				Try
					Return CType(Me(Me.m_dtConfig.fldConfigValueColumn), String)
				Catch e As InvalidCastException
					Throw New StrongTypingException("The value for column 'fldConfigValue' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set(ByVal value As String)
				Me(Me.m_dtConfig.fldConfigValueColumn) = value
			End Set
		End Property

		Public Function IsfldConfigValueNull() As Boolean
			Return Me.IsNull(Me.m_dtConfig.fldConfigValueColumn)
		End Function

		Public Sub SetfldConfigValueNull()
			' Stores DBNull rather than Nothing, so IsfldConfigValueNull reports True afterwards.
			Me(Me.m_dtConfig.fldConfigValueColumn) = System.Convert.DBNull
		End Sub

		Public Property ConfigDescription() As String
			Get
				Try
					' The same DBNull handling as fldConfigValue applies here. Check
					' IsConfigDescriptionNull before reading.
					Return CType(Me(Me.m_dtConfig.ConfigDescriptionColumn), String)
				Catch e As InvalidCastException
					Throw New StrongTypingException("The value for column 'ConfigDescription' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set(ByVal value As String)
				Me(Me.m_dtConfig.ConfigDescriptionColumn) = value
			End Set
		End Property

		Public Function IsConfigDescriptionNull() As Boolean
			Return Me.IsNull(Me.m_dtConfig.ConfigDescriptionColumn)
		End Function

		Public Sub SetConfigDescriptionNull()
			Me(Me.m_dtConfig.ConfigDescriptionColumn) = System.Convert.DBNull
		End Sub
	End Class

	Public Class clsDtConfigRowChangeEventArgs
		Inherits EventArgs


		''' <summary>
		''' Holds the typed row and the DataRowAction passed to the Config row events.
		''' </summary>
		Private eventRow As clsDrConfig
		Private eventAction As DataRowAction

		Public Sub New(ByVal row As clsDrConfig, ByVal action As DataRowAction)
			Me.eventRow = row
			Me.eventAction = action
		End Sub

		Public ReadOnly Property Row() As clsDrConfig
			Get
				Return Me.eventRow
			End Get
		End Property

		Public ReadOnly Property Action() As DataRowAction
			Get
				Return Me.eventAction
			End Get
		End Property
	End Class

	''' <summary>
	''' Builds the dictionary from a SqlDataReader by column position: 0 is the key and 1 is the
	''' value. Keys are upper-cased, so "MaxUsers" is stored as "MAXUSERS" and lookups must use
	''' upper case. Two keys differing only in case make Dictionary.Add throw, and that surfaces as
	''' the wrapped ApplicationException.
	''' </summary>
	Friend Shared Function GetDictionary() As Dictionary(Of String, String)
		Dim Dic As New Dictionary(Of String, String)
		Try
			Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue] FROM [Config]"
			Using cn As New SqlConnection(g_strConnectionString)
				cn.Open()
				Using cm As New SqlCommand(strSQL, cn)

					Using dr As SqlDataReader = cm.ExecuteReader()

						While (dr.Read())
							' A NULL value becomes Nothing instead of failing the CStr conversion.
							Dic.Add(CStr(dr(0)).ToUpper(), If(dr.IsDBNull(1), Nothing, CStr(dr(1))))
						End While

						dr.Close()
					End Using
				End Using
				cn.Close()
			End Using
		Catch objEx As Threading.ThreadAbortException
			Throw

		Catch objEx As Exception
			Throw New ApplicationException("clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & objEx.Message, objEx)

		End Try

		Return Dic

	End Function

	''' <summary>
	''' Update Config value for desired key.
	''' This create new ado connection and close after operation
	''' <exception cref="Exception">Throw any error occur during execute in table ""Config"": </exception>
	''' </summary>
	''' <param name="strKey">Config key</param>
	''' <param name="strValue">Config value</param>
	Friend Shared Sub SetValue(ByVal strKey As String, ByVal strValue As String)
		' The trace object spans the whole operation, and each caught exception is reported to it
		' before being rethrown.
		Using objPerf As New modPerformance.TraceObject

			Try
				Dim strSQL As String = "UPDATE [Config] SET [fldConfigValue] = @fldConfigValue WHERE [fldConfigKey] = @fldConfigKey"

				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()
					Using cm As New SqlCommand(strSQL, cn)
						' Limits the command to five seconds. An absent key updates zero rows and
						' is ignored here, with no insert as in the connection overload.
						cm.CommandTimeout = 5
						cm.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strKey
						cm.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = strValue
						cm.ExecuteNonQuery()
					End Using
					cn.Close()
				End Using

			Catch objEx As Threading.ThreadAbortException
				objPerf.Exception(objEx)
				Throw

			Catch objEx As Exception
				objPerf.Exception(objEx)
				Throw New ApplicationException("clsDbConfig.SetValue: Error updating record in table ""Config"": " & objEx.Message, objEx)

			End Try

		End Using
	End Sub

	''' <summary>
	''' Set Config value for desired key. If such key is absent in table - creates a new record. If the key is known, updates its value.
	''' This use passed connection and keep it open after operation
	''' <exception cref="Exception">Throw any error occur during execute in table ""Config"": </exception>
	''' </summary>
	''' <param name="scConnection">ADO connection to use for operation</param>
	''' <param name="strKey">Config key</param>
	''' <param name="strValue">Config value</param>
	Friend Shared Sub SetValue(ByVal scConnection As SqlConnection, ByVal strKey As String, ByVal strValue As String)
		Using objPerf As New modPerformance.TraceObject

			Try
				Dim strSQL As String
				Dim intResult As Integer

				strSQL = "UPDATE [Config] SET [fldConfigValue] = @fldConfigValue WHERE [fldConfigKey] = @fldConfigKey"
				' The caller's connection must already be open. It is used as is and is not closed
				' here.
				Using cm As New SqlCommand(strSQL, scConnection)
					cm.CommandTimeout = 5
					cm.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strKey
					cm.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = strValue
					intResult = cm.ExecuteNonQuery
				End Using

				' Zero affected rows means the key does not exist, so a new row is inserted. For
				' example, an absent key "A" updates 0 rows and is then inserted. A key already
				' present updates at least 1 row and skips the insert.
				If intResult = 0 Then

					strSQL = "INSERT INTO [Config] ([fldConfigKey], [fldConfigValue]) VALUES (@fldConfigKey, @fldConfigValue)"
					' No CommandTimeout is set, so the insert uses the command's default.
					' AddWithValue infers the parameter type from the String value.
					Using cm As New SqlCommand(strSQL, scConnection)
						cm.Parameters.AddWithValue("@fldConfigKey", strKey)
						cm.Parameters.AddWithValue("@fldConfigValue", strValue)
						cm.ExecuteNonQuery()
					End Using

				End If
			Catch objEx As Threading.ThreadAbortException
				objPerf.Exception(objEx)
				Throw

			Catch objEx As Exception
				objPerf.Exception(objEx)
				Throw New ApplicationException("clsDbConfig.SetValue: Error retrieving data from table ""Config"": " & objEx.Message, objEx)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Insert new record in table ""Config"" with Config value for desired key
	''' This create new ado connection and close after operation
	''' <exception cref="Exception">Throw any error occur during execute in table ""Config"": </exception>
	''' </summary>
	''' <param name="strKey">Config key</param>
	''' <param name="strValue">Config value</param>
	Friend Shared Sub InsertValue(ByVal strKey As String, ByVal strValue As String)
		' Inserts without checking whether the key exists, and has no catch, so database errors
		' reach the caller unwrapped.
		Dim strSQL As String
		Using cn As New SqlConnection(g_strConnectionString)
			cn.Open()

			strSQL = "INSERT INTO [Config] ([fldConfigKey], [fldConfigValue]) VALUES (@fldConfigKey, @fldConfigValue)"

			Using cm As New SqlCommand(strSQL, cn)
				cm.Parameters.AddWithValue("@fldConfigKey", strKey)
				cm.Parameters.AddWithValue("@fldConfigValue", strValue)
				cm.ExecuteNonQuery()
			End Using
			cn.Close()
		End Using
	End Sub

	''' <summary>
	''' Uses the caller's open connection and leaves it open. Like the other overload, it does no
	''' existence check or error wrapping.
	''' </summary>
	Friend Shared Sub InsertValue(ByVal scConnection As SqlConnection, ByVal strKey As String, ByVal strValue As String)
		Dim strSQL As String

		strSQL = "INSERT INTO [Config] ([fldConfigKey], [fldConfigValue]) VALUES (@fldConfigKey, @fldConfigValue)"

		Using cm As New SqlCommand(strSQL, scConnection)
			cm.Parameters.AddWithValue("@fldConfigKey", strKey)
			cm.Parameters.AddWithValue("@fldConfigValue", strValue)
			cm.ExecuteNonQuery()
		End Using
	End Sub

End Class
