' Builds SqlParameter objects for each ProductAdditional column and defines the typed
' ProductAdditional table whose rows are clsDrProductAdditional. The exact-value factories turn a
' missing value into DBNull, while the Like factories wrap text in wildcards under the same
' parameter names. LookupDataTableFromTable takes parameters of the same shape but, instead of
' going to the server, turns each one into a DataTable filter clause, searches rows already loaded
' in a clsDtProductAdditional and copies the matches into a new table. The typed table keeps its
' column fields in step with its column collection through InitClass, InitVars, Clone and the
' serialization constructor.
Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbProductAdditional

#Region "Private methods"

	'Lookup in data table
	Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtProductAdditional, ByVal ParamArray aspParams() As SqlParameter) As clsDtProductAdditional
		' Turns each parameter into a "column = literal" clause, using the name without its
		' leading '@' as the column, joins the clauses with AND and runs DataTable.Select on
		' dtTable. For example @ProductCode holding AB'C and @FreightCost holding 12.5 give
		' ProductCode = 'AB''C' AND FreightCost = 12.5. With no parameters the filter is an empty
		' string, which Select treats as matching every row. The trace object is disposed on every
		' exit path, including the rethrows below.
		Using objTrace As New TraceObject

			Const constLogicalAnd As String = " AND "
			Const constEquals As String = " = "
			Const constApostrophe As String = "'"
			' Date literals in a DataTable filter go between # marks in month/day/year order; the
			' seven fraction digits carry the full tick precision of a DateTime, so an equality
			' match is not lost to rounding.
			Const constFilterDateFormat As String = "#{0:MM/dd/yyyy HH:mm:ss.fffffff}#"
			Const constFilterDoubleSingleQuote As String = "''"
			Const constFilterNumericFormat As String = "{0}"
			Const constSquareCloseBracket As String = "]"

			Dim lstFilters As New List(Of String)
			Dim objParam As SqlParameter
			Dim drResultSet() As clsDrProductAdditional
			Dim drResult As clsDrProductAdditional

			Try

				' The result is a fresh, empty table, so the rows returned are copies and changing
				' them does not touch dtTable.
				Dim dtLookupTable As New clsDtProductAdditional

				For Each objParam In aspParams

					' Every name must start with '@' because Substring(1) below strips exactly one
					' leading character to get the column name; without this check a name would
					' silently lose its first letter.
					If objParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)

					' String is tested before IsNumeric so that numeric-looking text such as 123
					' is still quoted and compared as text. Each apostrophe in the value is
					' doubled to keep it inside the quoted literal.
					If TypeOf objParam.Value Is String Then
						lstFilters.Add(objParam.ParameterName.Substring(1) & constEquals & constApostrophe & CStr(objParam.Value).Replace(constApostrophe, constFilterDoubleSingleQuote) & constApostrophe)
					ElseIf TypeOf objParam.Value Is Boolean Then
						' Booleans are written as the quoted text CStr produces, that is 'True' or
						' 'False'.
						lstFilters.Add(objParam.ParameterName.Substring(1) & constEquals & constApostrophe & CStr(CBool(objParam.Value)) & constApostrophe)
					ElseIf TypeOf objParam.Value Is System.DateTime Then
						' Using the invariant culture's date format keeps the separators fixed
						' whatever the current thread culture is.
						lstFilters.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, objParam.ParameterName.Substring(1) & constEquals & constFilterDateFormat, objParam.Value))
					ElseIf IsNumeric(objParam.Value) Then
						' Invariant number formatting keeps a dot as the decimal separator, so
						' 12.5 is written as 12.5 even where the current culture would write 12,5.
						lstFilters.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, objParam.ParameterName.Substring(1) & constEquals & constFilterNumericFormat, objParam.Value))
					ElseIf TypeOf objParam.Value Is System.Guid Then
						' A Guid is written as its quoted text form.
						lstFilters.Add(objParam.ParameterName.Substring(1) & constEquals & constApostrophe & objParam.Value.ToString & constApostrophe)
					Else
						' Any other value ends here, including the DBNull that the Param factories
						' store when given no value, so a lookup cannot filter on null; a value of
						' Nothing fails on GetType while building this message and is then wrapped
						' by the general handler below.
						Throw New ApplicationException("Cannot select by data type '" & objParam.Value.GetType.ToString & "' on field [" & objParam.ParameterName.Substring(1) & constSquareCloseBracket)
					End If
				Next

				' Select with only a filter returns current rows, so rows marked Deleted in
				' dtTable are never matched; the result array is cast to the typed row array.
				drResultSet = CType(dtTable.Select(String.Join(constLogicalAnd, lstFilters.ToArray)), clsDrProductAdditional())

				If Not drResultSet Is Nothing Then
					For Each drResult In drResultSet
						' ImportRow copies values and row state into dtLookupTable; the source
						' rows remain in dtTable.
						dtLookupTable.ImportRow(drResult)
					Next
				End If

				Return dtLookupTable

			Catch ex As ThreadAbortException

				' Thread aborts are rethrown as they are, without tracing or wrapping.
				Throw

			Catch ex As Exception
				' Any other failure, including a filter syntax error or an unknown column name
				' reported by Select, is recorded on the trace object and then rethrown wrapped
				' with the method and table names, keeping the original as the inner exception.
				objTrace.Exception(ex)

				Throw New ApplicationException("clsDbProductAdditional.LookupDataTableFromTable: Error filtering data in table ""ProductAdditional"": " & ex.Message, ex)

			End Try

		End Using

	End Function

#End Region

#Region "Defaults"

#End Region

#Region "Parameter constructors"
	''' <summary>
	''' The ID is a non-nullable Guid, so unlike the other factories this one has no DBNull branch.
	''' </summary>
	Friend Shared Function ParamProductAdditionalID(ByVal guidProductAdditionalID As Guid) As SqlParameter
		Return New SqlParameter() With {
			.ParameterName = "@ProductAdditionalID",
			.SqlDbType = SqlDbType.UniqueIdentifier,
			.Value = guidProductAdditionalID}
	End Function

	''' <summary>
	''' Nothing and an empty Nullable are the same case here; both become DBNull so the value
	''' reaches SQL Server as NULL, otherwise the DateTime itself is stored. The Nullable factories
	''' below follow the same pattern.
	''' </summary>
	Friend Shared Function ParamProductLogDateTime(ByVal dtProductLogDateTime As Nullable(Of DateTime)) As SqlParameter
		Dim prmCurrent As New SqlParameter
		prmCurrent.ParameterName = "@ProductLogDateTime"
		prmCurrent.SqlDbType = SqlDbType.DateTime
		If dtProductLogDateTime Is Nothing OrElse dtProductLogDateTime.HasValue = False Then
			prmCurrent.Value = DBNull.Value
		Else
			prmCurrent.Value = dtProductLogDateTime
		End If
		Return prmCurrent
	End Function


	''' <summary>
	''' Nothing becomes DBNull, while an empty string is passed through as an empty string, so the
	''' two reach the database differently.
	''' </summary>
	Friend Shared Function ParamProductCode(ByVal strProductCode As String) As SqlParameter
		Dim prmCurrent As New SqlParameter
		prmCurrent.ParameterName = "@ProductCode"
		prmCurrent.SqlDbType = SqlDbType.NVarChar
		If strProductCode Is Nothing Then
			prmCurrent.Value = DBNull.Value
		Else
			prmCurrent.Value = strProductCode
		End If
		Return prmCurrent
	End Function

	''' <summary>
	''' Builds a contains-pattern for a SQL LIKE comparison: the text is wrapped in % and its
	''' wildcard characters are bracketed so they match literally. '[' is replaced first; done
	''' later, it would also escape the brackets just added around % and _. For example 10%_x
	''' becomes %10[%][_]x%. The input must not be Nothing, because Replace is called on it
	''' directly.
	''' </summary>
	Friend Shared Function LikeParamProductCode(ByVal strProductCode As String) As SqlParameter
		Dim prmCurrent As New SqlParameter
		prmCurrent.ParameterName = "@ProductCode"
		prmCurrent.SqlDbType = SqlDbType.NVarChar
		prmCurrent.Value = "%" & strProductCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
		Return prmCurrent
	End Function


	''' <summary>
	''' Sent as SqlDbType.Decimal with no Precision or Scale set on the parameter.
	''' </summary>
	Friend Shared Function ParamFreightCost(ByVal decFreightCost As Nullable(Of Decimal)) As SqlParameter
		Dim prmCurrent As New SqlParameter
		prmCurrent.ParameterName = "@FreightCost"
		prmCurrent.SqlDbType = SqlDbType.Decimal
		If decFreightCost Is Nothing OrElse decFreightCost.HasValue = False Then
			prmCurrent.Value = DBNull.Value
		Else
			prmCurrent.Value = decFreightCost
		End If
		Return prmCurrent
	End Function


	''' <summary>
	''' A missing percentage becomes DBNull rather than zero.
	''' </summary>
	Friend Shared Function ParamProductCoOLPercentage(ByVal intProductCoOLPercentage As Nullable(Of Integer)) As SqlParameter
		Dim prmCurrent As New SqlParameter
		prmCurrent.ParameterName = "@ProductCoOLPercentage"
		prmCurrent.SqlDbType = SqlDbType.Int
		If intProductCoOLPercentage Is Nothing OrElse intProductCoOLPercentage.HasValue = False Then
			prmCurrent.Value = DBNull.Value
		Else
			prmCurrent.Value = intProductCoOLPercentage
		End If
		Return prmCurrent
	End Function


	Friend Shared Function ParamProductCoOLDescription(ByVal strProductCoOLDescription As String) As SqlParameter
		Dim prmCurrent As New SqlParameter
		prmCurrent.ParameterName = "@ProductCoOLDescription"
		prmCurrent.SqlDbType = SqlDbType.NVarChar
		If strProductCoOLDescription Is Nothing Then
			prmCurrent.Value = DBNull.Value
		Else
			prmCurrent.Value = strProductCoOLDescription
		End If
		Return prmCurrent
	End Function

	Friend Shared Function LikeParamProductCoOLDescription(ByVal strProductCoOLDescription As String) As SqlParameter
		Dim prmCurrent As New SqlParameter
		prmCurrent.ParameterName = "@ProductCoOLDescription"
		prmCurrent.SqlDbType = SqlDbType.NVarChar
		prmCurrent.Value = "%" & strProductCoOLDescription.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
		Return prmCurrent
	End Function


	''' <summary>
	''' Sent as Bit; a missing value becomes DBNull rather than False.
	''' </summary>
	Friend Shared Function ParamProductCoOLLogo(ByVal blnProductCoOLLogo As Nullable(Of Boolean)) As SqlParameter
		Dim prmCurrent As New SqlParameter
		prmCurrent.ParameterName = "@ProductCoOLLogo"
		prmCurrent.SqlDbType = SqlDbType.Bit
		If blnProductCoOLLogo Is Nothing OrElse blnProductCoOLLogo.HasValue = False Then
			prmCurrent.Value = DBNull.Value
		Else
			prmCurrent.Value = blnProductCoOLLogo
		End If
		Return prmCurrent
	End Function


	Friend Shared Function ParamProductAdditionalLabelName1(ByVal strProductAdditionalLabelName1 As String) As SqlParameter
		Dim prmCurrent As New SqlParameter
		prmCurrent.ParameterName = "@ProductAdditionalLabelName1"
		prmCurrent.SqlDbType = SqlDbType.NVarChar
		If strProductAdditionalLabelName1 Is Nothing Then
			prmCurrent.Value = DBNull.Value
		Else
			prmCurrent.Value = strProductAdditionalLabelName1
		End If
		Return prmCurrent
	End Function

	''' <summary>
	''' Same escaping and wrapping as LikeParamProductCode, so the input must not be Nothing.
	''' </summary>
	Friend Shared Function LikeParamProductAdditionalLabelName1(ByVal strProductAdditionalLabelName1 As String) As SqlParameter
		Dim prmCurrent As New SqlParameter
		prmCurrent.ParameterName = "@ProductAdditionalLabelName1"
		prmCurrent.SqlDbType = SqlDbType.NVarChar
		prmCurrent.Value = "%" & strProductAdditionalLabelName1.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
		Return prmCurrent
	End Function


	Friend Shared Function ParamProductAdditionalLabelName2(ByVal strProductAdditionalLabelName2 As String) As SqlParameter
		Dim prmCurrent As New SqlParameter
		prmCurrent.ParameterName = "@ProductAdditionalLabelName2"
		prmCurrent.SqlDbType = SqlDbType.NVarChar
		If strProductAdditionalLabelName2 Is Nothing Then
			prmCurrent.Value = DBNull.Value
		Else
			prmCurrent.Value = strProductAdditionalLabelName2
		End If
		Return prmCurrent
	End Function

	''' <summary>
	''' Same escaping and wrapping as LikeParamProductCode, so the input must not be Nothing.
	''' </summary>
	Friend Shared Function LikeParamProductAdditionalLabelName2(ByVal strProductAdditionalLabelName2 As String) As SqlParameter
		Dim prmCurrent As New SqlParameter
		prmCurrent.ParameterName = "@ProductAdditionalLabelName2"
		prmCurrent.SqlDbType = SqlDbType.NVarChar
		prmCurrent.Value = "%" & strProductAdditionalLabelName2.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
		Return prmCurrent
	End Function


	Friend Shared Function ParamProductCreated(ByVal dtProductCreated As Nullable(Of DateTime)) As SqlParameter
		Dim prmCurrent As New SqlParameter
		prmCurrent.ParameterName = "@ProductCreated"
		prmCurrent.SqlDbType = SqlDbType.DateTime
		If dtProductCreated Is Nothing OrElse dtProductCreated.HasValue = False Then
			prmCurrent.Value = DBNull.Value
		Else
			prmCurrent.Value = dtProductCreated
		End If
		Return prmCurrent
	End Function


	''' <summary>
	''' The identifier is carried as Decimal, matching the Decimal type of the VehicleID column in
	''' the table below.
	''' </summary>
	Friend Shared Function ParamVehicleID(ByVal decVehicleID As Nullable(Of Decimal)) As SqlParameter
		Dim prmCurrent As New SqlParameter
		prmCurrent.ParameterName = "@VehicleID"
		prmCurrent.SqlDbType = SqlDbType.Decimal
		If decVehicleID Is Nothing OrElse decVehicleID.HasValue = False Then
			prmCurrent.Value = DBNull.Value
		Else
			prmCurrent.Value = decVehicleID
		End If
		Return prmCurrent
	End Function


#End Region

#Region "Data table class"

	''' <summary>
	''' Strongly typed table for ProductAdditional rows: it fixes eleven columns, produces
	''' clsDrProductAdditional rows and raises the base row events again with typed arguments.
	''' </summary>
	Public Class clsDtProductAdditional
		Inherits TypedTableBase(Of clsDrProductAdditional)

#Region "Private variables"
		''' <summary>
		''' Cached column references, created by InitClass for a new table or looked up again by
		''' InitVars after cloning or deserialization; the Column properties return them.
		''' </summary>
		Private m_dcProductAdditionalID As DataColumn
		Private m_dcProductLogDateTime As DataColumn
		Private m_dcProductCode As DataColumn
		Private m_dcFreightCost As DataColumn
		Private m_dcProductCoOLPercentage As DataColumn
		Private m_dcProductCoOLDescription As DataColumn
		Private m_dcProductCoOLLogo As DataColumn
		Private m_dcProductAdditionalLabelName1 As DataColumn
		Private m_dcProductAdditionalLabelName2 As DataColumn
		Private m_dcProductCreated As DataColumn
		Private m_dcVehicleID As DataColumn
#End Region

#Region "Constructors"
		''' <summary>
		''' The table name is set before the columns are added, and InitClass runs between BeginInit
		''' and EndInit so the column setup is applied as one initialization.
		''' </summary>
		Public Sub New()
			MyBase.New()
			Me.TableName = "ProductAdditional"
			Me.BeginInit()
			Me.InitClass()
			Me.EndInit()
		End Sub

		''' <summary>
		''' Copies naming and sizing settings from another table but adds no columns, so the column
		''' fields stay Nothing here. Case sensitivity, locale and namespace are copied only where
		''' the source table overrides its DataSet's value; table.DataSet is read, so the source
		''' must belong to a DataSet.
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
		''' The base constructor restores the schema and data from the serialized form; InitVars
		''' then rebinds the column fields to the restored columns by name.
		''' </summary>
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
			Me.InitVars()
		End Sub
#End Region

#Region "Public properties"
		Public ReadOnly Property ProductAdditionalIDColumn() As DataColumn
			Get
				Return Me.m_dcProductAdditionalID
			End Get
		End Property

		Public ReadOnly Property ProductLogDateTimeColumn() As DataColumn
			Get
				Return Me.m_dcProductLogDateTime
			End Get
		End Property

		Public ReadOnly Property ProductCodeColumn() As DataColumn
			Get
				Return Me.m_dcProductCode
			End Get
		End Property

		Public ReadOnly Property FreightCostColumn() As DataColumn
			Get
				Return Me.m_dcFreightCost
			End Get
		End Property

		Public ReadOnly Property ProductCoOLPercentageColumn() As DataColumn
			Get
				Return Me.m_dcProductCoOLPercentage
			End Get
		End Property

		Public ReadOnly Property ProductCoOLDescriptionColumn() As DataColumn
			Get
				Return Me.m_dcProductCoOLDescription
			End Get
		End Property

		Public ReadOnly Property ProductCoOLLogoColumn() As DataColumn
			Get
				Return Me.m_dcProductCoOLLogo
			End Get
		End Property

		Public ReadOnly Property ProductAdditionalLabelName1Column() As DataColumn
			Get
				Return Me.m_dcProductAdditionalLabelName1
			End Get
		End Property

		Public ReadOnly Property ProductAdditionalLabelName2Column() As DataColumn
			Get
				Return Me.m_dcProductAdditionalLabelName2
			End Get
		End Property

		Public ReadOnly Property ProductCreatedColumn() As DataColumn
			Get
				Return Me.m_dcProductCreated
			End Get
		End Property

		Public ReadOnly Property VehicleIDColumn() As DataColumn
			Get
				Return Me.m_dcVehicleID
			End Get
		End Property

		''' <summary>
		''' Reads Rows.Count, so rows marked Deleted but not yet accepted are included.
		''' </summary>
		Public ReadOnly Property Count() As Integer
			Get
				Return CInt(Me.Rows.Count)
			End Get
		End Property

		''' <summary>
		''' The cast holds because this table's rows are created through NewRowFromBuilder; an index
		''' outside the row range throws from Rows.
		''' </summary>
		Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrProductAdditional
			Get
				Return CType(Me.Rows(index), clsDrProductAdditional)
			End Get
		End Property
#End Region

#Region "Row changing events"
		''' <summary>
		''' Handlers receive the row already cast to clsDrProductAdditional together with the base
		''' action.
		''' </summary>
		Public Delegate Sub ProductAdditionalRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtProductAdditionalRowChangeEventArgs)

		Public Event ProductAdditionalRowChanging As ProductAdditionalRowChangeEventHandler
		Public Event ProductAdditionalRowChanged As ProductAdditionalRowChangeEventHandler
		Public Event ProductAdditionalRowDeleting As ProductAdditionalRowChangeEventHandler
		Public Event ProductAdditionalRowDeleted As ProductAdditionalRowChangeEventHandler
#End Region

#Region "Public methods"

		Public Overloads Sub AddProductAdditionalRow(ByVal row As clsDrProductAdditional)
			Me.Rows.Add(row)
		End Sub

		''' <summary>
		''' Values are assigned through ItemArray by position, so the argument order must stay the
		''' same as the column order built in InitClass. The date, number and Boolean arguments are
		''' non-nullable, so those columns cannot be set to NULL through this overload.
		''' </summary>
		Public Overloads Function AddProductAdditionalRow(ByVal ProductAdditionalID As System.Guid, ByVal ProductLogDateTime As System.DateTime, ByVal ProductCode As String, ByVal FreightCost As Decimal, ByVal ProductCoOLPercentage As Integer, ByVal ProductCoOLDescription As String, ByVal ProductCoOLLogo As Boolean, ByVal ProductAdditionalLabelName1 As String, ByVal ProductAdditionalLabelName2 As String, ByVal ProductCreated As Date, ByVal VehicleID As Decimal) As clsDrProductAdditional
			Dim rowclsDrProductAdditional As clsDrProductAdditional = CType(Me.NewRow, clsDrProductAdditional)
			Dim columnValuesArray() As Object = New Object() {ProductAdditionalID, ProductLogDateTime, ProductCode, FreightCost, ProductCoOLPercentage, ProductCoOLDescription, ProductCoOLLogo, ProductAdditionalLabelName1, ProductAdditionalLabelName2, ProductCreated, VehicleID}
			rowclsDrProductAdditional.ItemArray = columnValuesArray
			Me.Rows.Add(rowclsDrProductAdditional)
			Return rowclsDrProductAdditional
		End Function

		''' <summary>
		''' Base Clone copies the schema into a new instance; InitVars then points that clone's
		''' column fields at its own columns by name.
		''' </summary>
		Public Overrides Function Clone() As DataTable
			Dim t As clsDtProductAdditional = CType(MyBase.Clone, clsDtProductAdditional)
			t.InitVars()
			Return t
		End Function

		''' <summary>
		''' Lets the base class create a new typed instance rather than a plain DataTable when it
		''' clones or copies this table.
		''' </summary>
		Protected Overrides Function CreateInstance() As DataTable
			Return New clsDtProductAdditional()
		End Function

		''' <summary>
		''' Looks up each column by name in the existing collection; a missing column leaves its
		''' field Nothing instead of throwing.
		''' </summary>
		Friend Sub InitVars()
			Me.m_dcProductAdditionalID = MyBase.Columns(FieldNameProductAdditionalID)
			Me.m_dcProductLogDateTime = MyBase.Columns(FieldNameProductLogDateTime)
			Me.m_dcProductCode = MyBase.Columns(FieldNameProductCode)
			Me.m_dcFreightCost = MyBase.Columns(FieldNameFreightCost)
			Me.m_dcProductCoOLPercentage = MyBase.Columns(FieldNameProductCoOLPercentage)
			Me.m_dcProductCoOLDescription = MyBase.Columns(FieldNameProductCoOLDescription)
			Me.m_dcProductCoOLLogo = MyBase.Columns(FieldNameProductCoOLLogo)
			Me.m_dcProductAdditionalLabelName1 = MyBase.Columns(FieldNameProductAdditionalLabelName1)
			Me.m_dcProductAdditionalLabelName2 = MyBase.Columns(FieldNameProductAdditionalLabelName2)
			Me.m_dcProductCreated = MyBase.Columns(FieldNameProductCreated)
			Me.m_dcVehicleID = MyBase.Columns(FieldNameVehicleID)

		End Sub

		''' <summary>
		''' Creates the eleven columns in the order that ItemArray positions and
		''' AddProductAdditionalRow rely on; only ProductAdditionalID rejects DBNull, every other
		''' column accepts it.
		''' </summary>
		Private Sub InitClass()
			Me.m_dcProductAdditionalID = New DataColumn(FieldNameProductAdditionalID, GetType(System.Guid), Nothing, System.Data.MappingType.Element)
			Me.m_dcProductAdditionalID.AllowDBNull = False
			MyBase.Columns.Add(Me.m_dcProductAdditionalID)

			Me.m_dcProductLogDateTime = New DataColumn(FieldNameProductLogDateTime, GetType(DateTime), Nothing, System.Data.MappingType.Element)
			Me.m_dcProductLogDateTime.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcProductLogDateTime)

			Me.m_dcProductCode = New DataColumn(FieldNameProductCode, GetType(String), Nothing, System.Data.MappingType.Element)
			Me.m_dcProductCode.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcProductCode)

			Me.m_dcFreightCost = New DataColumn(FieldNameFreightCost, GetType(Decimal), Nothing, System.Data.MappingType.Element)
			Me.m_dcFreightCost.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcFreightCost)

			Me.m_dcProductCoOLPercentage = New DataColumn(FieldNameProductCoOLPercentage, GetType(Integer), Nothing, System.Data.MappingType.Element)
			Me.m_dcProductCoOLPercentage.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcProductCoOLPercentage)

			Me.m_dcProductCoOLDescription = New DataColumn(FieldNameProductCoOLDescription, GetType(String), Nothing, System.Data.MappingType.Element)
			Me.m_dcProductCoOLDescription.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcProductCoOLDescription)

			Me.m_dcProductCoOLLogo = New DataColumn(FieldNameProductCoOLLogo, GetType(Boolean), Nothing, System.Data.MappingType.Element)
			Me.m_dcProductCoOLLogo.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcProductCoOLLogo)

			Me.m_dcProductAdditionalLabelName1 = New DataColumn(FieldNameProductAdditionalLabelName1, GetType(String), Nothing, System.Data.MappingType.Element)
			Me.m_dcProductAdditionalLabelName1.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcProductAdditionalLabelName1)

			Me.m_dcProductAdditionalLabelName2 = New DataColumn(FieldNameProductAdditionalLabelName2, GetType(String), Nothing, System.Data.MappingType.Element)
			Me.m_dcProductAdditionalLabelName2.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcProductAdditionalLabelName2)

			Me.m_dcProductCreated = New DataColumn(FieldNameProductCreated, GetType(DateTime), Nothing, System.Data.MappingType.Element)
			Me.m_dcProductCreated.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcProductCreated)

			Me.m_dcVehicleID = New DataColumn(FieldNameVehicleID, GetType(Decimal), Nothing, System.Data.MappingType.Element)
			Me.m_dcVehicleID.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcVehicleID)

		End Sub

		Public Function NewProductAdditionalRow() As clsDrProductAdditional
			Return CType(Me.NewRow, clsDrProductAdditional)
		End Function

		''' <summary>
		''' The base table calls this whenever it builds a row, so rows from NewRow come back as
		''' clsDrProductAdditional, which the casts in Item, NewProductAdditionalRow and the event
		''' handlers depend on.
		''' </summary>
		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New clsDrProductAdditional(builder)
		End Function

		''' <summary>
		''' Tells the base table which row class this table produces.
		''' </summary>
		Protected Overrides Function GetRowType() As System.Type
			Return GetType(clsDrProductAdditional)
		End Function

		''' <summary>
		''' The base handler runs first, so its RowChanged listeners are notified before the typed
		''' event; the typed event is raised only when a handler is attached, which avoids building
		''' the argument otherwise.
		''' </summary>
		Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowChanged(e)
			If Not (Me.ProductAdditionalRowChangedEvent Is Nothing) Then
				RaiseEvent ProductAdditionalRowChanged(Me, New clsDtProductAdditionalRowChangeEventArgs(CType(e.Row, clsDrProductAdditional), e.Action))
			End If
		End Sub

		''' <summary>
		''' Same order as OnRowChanged: base RowChanging listeners first, then the typed event if
		''' anyone listens.
		''' </summary>
		Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowChanging(e)
			If Not (Me.ProductAdditionalRowChangingEvent Is Nothing) Then
				RaiseEvent ProductAdditionalRowChanging(Me, New clsDtProductAdditionalRowChangeEventArgs(CType(e.Row, clsDrProductAdditional), e.Action))
			End If
		End Sub

		''' <summary>
		''' Same order as OnRowChanged; the row passed along is the one that was deleted.
		''' </summary>
		Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowDeleted(e)
			If Not (Me.ProductAdditionalRowDeletedEvent Is Nothing) Then
				RaiseEvent ProductAdditionalRowDeleted(Me, New clsDtProductAdditionalRowChangeEventArgs(CType(e.Row, clsDrProductAdditional), e.Action))
			End If
		End Sub

		''' <summary>
		''' Same order as OnRowChanged; the row passed along is the one about to be deleted.
		''' </summary>
		Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowDeleting(e)
			If Not (Me.ProductAdditionalRowDeletingEvent Is Nothing) Then
				RaiseEvent ProductAdditionalRowDeleting(Me, New clsDtProductAdditionalRowChangeEventArgs(CType(e.Row, clsDrProductAdditional), e.Action))
			End If
		End Sub

		''' <summary>
		''' DataRowCollection.Remove takes the row out of the table at once instead of marking it
		''' Deleted, so no pending delete is left for a data adapter to send.
		''' </summary>
		Public Sub RemoveProductAdditionalRow(ByVal row As clsDrProductAdditional)
			Me.Rows.Remove(row)
		End Sub


#End Region

	End Class
#End Region

#Region "Data row class"

	Partial Public Class clsDrProductAdditional
		Inherits DataRow

#Region "Private variables"
#End Region

#Region "Public properties"

#End Region

	End Class

#End Region

End Class
