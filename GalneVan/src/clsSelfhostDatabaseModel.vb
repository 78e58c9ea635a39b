' Defines a typed ADO.NET gift-card table, its row class and event arguments, plus a DataSet
' subclass that hosts one table named "GiftCard". The table defines seven columns, creates every
' row as clsDrGiftCard through NewRowFromBuilder, and re-raises the base DataTable row events as
' typed events that carry the row and its DataRowAction. Each row caches its owning table when it
' is built and reads and writes cells through that table's column properties; getters for the
' three nullable columns turn a DBNull cast failure into StrongTypingException. The dataset
' creates the table in InitClass and keeps its cached dtGiftCard field in step through InitVars
' after cloning, deserialization, XML reads and table removal.
Partial Public NotInheritable Class clsDbGiftCard
	Partial Public Class clsDtGiftCard
		Inherits TypedTableBase(Of clsDrGiftCard)
		
		''' <summary>
		''' Raised from the OnRow* overrides below, each with the row cast to clsDrGiftCard and the
		''' action taken from the base event.
		''' </summary>
		Public Event GiftCardRowChanged As GiftCardRowChangeEventHandler
		Public Event GiftCardRowDeleting As GiftCardRowChangeEventHandler
		Public Event GiftCardRowDeleted As GiftCardRowChangeEventHandler
		
		Public Delegate Sub GiftCardRowChangeEventHandler(sender As Object, e as clsDtGiftCardRowChangeEventArgs)
		
		''' <summary>
		''' Appends a row built elsewhere, normally from NewGiftCardRow; DataRowCollection.Add
		''' rejects a row that belongs to another table.
		''' </summary>
		Public Overloads Sub AddGiftCardRow(row As clsDrGiftCard)
			Rows.Add(row)
		End Sub
		
		''' <summary>
		''' Values are assigned positionally, so the array order must match the column order
		''' InitClass creates: ID, Code, Created, Activated, InitialValue, CurrentValue, Active.
		''' </summary>
		Public Overloads Function AddGiftCardRow(GiftCardID As Integer, Code As String, Created As DateTime, Activated As DateTime, _
				InitialValue As Decimal, CurrentValue As Decimal, Active As Boolean) As clsDrGiftCard
			Dim rowGiftCardRow As clsDrGiftCard = CType(NewRow,clsDrGiftCard)
			Dim columnValuesArray() As Object = New Object() {GiftCardID, Code, Created, Activated, InitialValue, CurrentValue, Active}
			rowGiftCardRow.ItemArray = columnValuesArray
			Rows.Add(rowGiftCardRow)
			Return rowGiftCardRow
		End Function
		
		''' <summary>
		''' MyBase.Clone builds the copy through CreateInstance, so the cast holds; InitVars then
		''' re-points the cached column fields at the clone's own columns instead of this table's.
		''' </summary>
		Public Overrides Function Clone() As DataTable
			Dim cln As clsDtGiftCard = CType(MyBase.Clone,clsDtGiftCard)
			cln.InitVars
			Return cln
		End Function
		
		Protected Overrides Function CreateInstance() As DataTable
			Return New clsDtGiftCard()
		End Function
		
		''' <summary>
		''' Binds existing columns by name rather than creating them; a name missing from Columns
		''' leaves its field Nothing.
		''' </summary>
		Friend Sub InitVars()
			Me.m_dcGiftCardID = MyBase.Columns(FieldNameGiftCardID)
			Me.m_dcCode = MyBase.Columns(FieldNameCode)
			Me.m_dcCreated = MyBase.Columns(FieldNameCreated)
			Me.m_dcActivated = MyBase.Columns(FieldNameActivated)
			Me.m_dcInitialValue = MyBase.Columns(FieldNameInitialValue)
			Me.m_dcCurrentValue = MyBase.Columns(FieldNameCurrentValue)
			Me.m_dcActive = MyBase.Columns(FieldNameActive)
		End Sub
		
		''' <summary>
		''' Column order here is the ItemArray order used by AddGiftCardRow. ID, Code, Created and
		''' Active reject DBNull; Activated, InitialValue and CurrentValue accept it, which is why
		''' only those three have IsXNull and SetXNull helpers on the row.
		''' </summary>
		Private Sub InitClass()
			Me.m_dcGiftCardID = New DataColumn(FieldNameGiftCardID, GetType(System.Int32), Nothing, System.Data.MappingType.Element)
			Me.m_dcGiftCardID.AllowDBNull = false
			MyBase.Columns.Add(Me.m_dcGiftCardID)
			Me.m_dcCode = New DataColumn(FieldNameCode, GetType(System.String), Nothing, System.Data.MappingType.Element)
			Me.m_dcCode.AllowDBNull = false
			MyBase.Columns.Add(Me.m_dcCode)
			Me.m_dcCreated = New DataColumn(FieldNameCreated, GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
			Me.m_dcCreated.AllowDBNull = false
			MyBase.Columns.Add(Me.m_dcCreated)
			Me.m_dcActivated = New DataColumn(FieldNameActivated, GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
			Me.m_dcActivated.AllowDBNull = true
			MyBase.Columns.Add(Me.m_dcActivated)
			Me.m_dcInitialValue = New DataColumn(FieldNameInitialValue, GetType(System.Decimal), Nothing, System.Data.MappingType.Element)
			Me.m_dcInitialValue.AllowDBNull = true
			MyBase.Columns.Add(Me.m_dcInitialValue)
			Me.m_dcCurrentValue = New DataColumn(FieldNameCurrentValue, GetType(System.Decimal), Nothing, System.Data.MappingType.Element)
			Me.m_dcCurrentValue.AllowDBNull = true
			MyBase.Columns.Add(Me.m_dcCurrentValue)
			Me.m_dcActive = New DataColumn(FieldNameActive, GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
			Me.m_dcActive.AllowDBNull = false
			MyBase.Columns.Add(Me.m_dcActive)
		End Sub
		
		''' <summary>
		''' NewRow goes through NewRowFromBuilder, so the cast always succeeds; the row stays
		''' detached until it is added.
		''' </summary>
		Public Function NewGiftCardRow() As clsDrGiftCard
			Return CType(NewRow,clsDrGiftCard)
		End Function
		
		''' <summary>
		''' The DataTable calls this for every row it creates, which keeps all rows in this table of
		''' type clsDrGiftCard.
		''' </summary>
		Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
			Return New clsDrGiftCard(builder)
		End Function
		
		Protected Overrides Function GetRowType() As System.Type
			Return GetType(clsDrGiftCard)
		End Function
		
		''' <summary>
		''' The base call runs first so plain RowChanged handlers fire before the typed event; the
		''' subscriber check skips building event args when nobody listens.
		''' </summary>
		Protected Overrides Sub OnRowChanged(e As DataRowChangeEventArgs)
			MyBase.OnRowChanged(e)
			If (Not (Me.GiftCardRowChangedEvent) Is Nothing) Then
				RaiseEvent GiftCardRowChanged(Me, New clsDtGiftCardRowChangeEventArgs(CType(e.Row,clsDrGiftCard), e.Action))
			End If
		End Sub
		
		Protected Overrides Sub OnRowChanging(e As DataRowChangeEventArgs)
			MyBase.OnRowChanging(e)
			If (Not (Me.GiftCardRowChangingEvent) Is Nothing) Then
				RaiseEvent GiftCardRowChanging(Me, New clsDtGiftCardRowChangeEventArgs(CType(e.Row,clsDrGiftCard), e.Action))
			End If
		End Sub
		
		''' <summary>
		''' By the time this fires the row is in the Deleted state, so handlers reading its current
		''' values get DeletedRowInaccessibleException.
		''' </summary>
		Protected Overrides Sub OnRowDeleted(e As DataRowChangeEventArgs)
			MyBase.OnRowDeleted(e)
			If (Not (Me.GiftCardRowDeletedEvent) Is Nothing) Then
				RaiseEvent GiftCardRowDeleted(Me, New clsDtGiftCardRowChangeEventArgs(CType(e.Row,clsDrGiftCard), e.Action))
			End If
		End Sub
		
		Protected Overrides Sub OnRowDeleting(e As DataRowChangeEventArgs)
			MyBase.OnRowDeleting(e)
			If (Not (Me.GiftCardRowDeletingEvent) Is Nothing) Then
				RaiseEvent GiftCardRowDeleting(Me, New clsDtGiftCardRowChangeEventArgs(CType(e.Row,clsDrGiftCard), e.Action))
			End If
		End Sub
		
		''' <summary>
		''' Rows.Remove detaches the row at once instead of marking it Deleted as row.Delete does.
		''' </summary>
		Public Sub RemoveGiftCardRow(row As clsDrGiftCard)
			Rows.Remove(row)
		End Sub
		
	End Class
	
	'''<summary>
	'''Represents strongly named DataRow class.
	'''</summary>
	Public Class clsDrGiftCard
		Inherits DataRow
		
		''' <summary>
		''' Owning table captured once in the constructor; every property accessor uses it to find
		''' its column.
		''' </summary>
		Private m_dtGiftCard As clsDtGiftCard
		
		Friend Sub New(rb As DataRowBuilder)
			MyBase.New(rb)
			' The builder has already attached the row to its table here, so Me.Table is the typed
			' table that created it.
			Me.m_dtGiftCard = CType(Me.Table,clsDtGiftCard)
		End Sub
		
		Public Property GiftCardID As Integer
			Get
				' No DBNull wrapper on this getter; its column is declared with AllowDBNull false.
				Return CType(Me(Me.m_dtGiftCard.GiftCardIDColumn),Integer)
			End Get
			Set
				Me(Me.m_dtGiftCard.GiftCardIDColumn) = value
			End Set
		End Property
		
		Public Property Code As String
			Get
				Return CType(Me(Me.m_dtGiftCard.CodeColumn),String)
			End Get
			Set
				Me(Me.m_dtGiftCard.CodeColumn) = value
			End Set
		End Property
		
		Public Property Created As Date
			Get
				Return CType(Me(Me.m_dtGiftCard.CreatedColumn),Date)
			End Get
			Set
				Me(Me.m_dtGiftCard.CreatedColumn) = value
			End Set
		End Property
		
		Public Property Activated As Date
			Get
				' When the cell holds DBNull the Date cast throws InvalidCastException, which is
				' rethrown as StrongTypingException with the original as inner exception; call
				' IsActivatedNull first to avoid it.
				Try 
					Return CType(Me(Me.m_dtGiftCard.ActivatedColumn),Date)
				Catch e As InvalidCastException
					Throw New StrongTypingException("The value for column 'Activated' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set
				Me(Me.m_dtGiftCard.ActivatedColumn) = value
			End Set
		End Property
		
		Public Function IsActivatedNull() As Boolean
			Return Me.IsNull(Me.m_dtGiftCard.ActivatedColumn)
		End Function
		
		''' <summary>
		''' A Date value cannot represent DBNull, so clearing the cell needs this separate method.
		''' </summary>
		Public Sub SetActivatedNull()
			Me(Me.m_dtGiftCard.ActivatedColumn) = System.Convert.DBNull
		End Sub
		
		Public Property InitialValue As Decimal
			Get
				' Same DBNull handling as Activated; check IsInitialValueNull before reading.
				Try 
					Return CType(Me(Me.m_dtGiftCard.InitialValueColumn),Decimal)
				Catch e As InvalidCastException
					Throw New StrongTypingException("The value for column 'InitialValue' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set
				Me(Me.m_dtGiftCard.InitialValueColumn) = value
			End Set
		End Property
		
		Public Function IsInitialValueNull() As Boolean
			Return Me.IsNull(Me.m_dtGiftCard.InitialValueColumn)
		End Function
		
		Public Sub SetInitialValueNull()
			Me(Me.m_dtGiftCard.InitialValueColumn) = System.Convert.DBNull
		End Sub
		
		Public Property CurrentValue As Decimal
			Get
				' Same DBNull handling as Activated; check IsCurrentValueNull before reading.
				Try 
					Return CType(Me(Me.m_dtGiftCard.CurrentValueColumn),Decimal)
				Catch e As InvalidCastException
					Throw New StrongTypingException("The value for column 'CurrentValue' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set
				Me(Me.m_dtGiftCard.CurrentValueColumn) = value
			End Set
		End Property
		
		Public Function IsCurrentValueNull() As Boolean
			Return Me.IsNull(Me.m_dtGiftCard.CurrentValueColumn)
		End Function
		
		Public Sub SetCurrentValueNull()
			Me(Me.m_dtGiftCard.CurrentValueColumn) = System.Convert.DBNull
		End Sub
		
		Public Property Active As Boolean
			Get
				Return CType(Me(Me.m_dtGiftCard.ActiveColumn),Boolean)
			End Get
			Set
				Me(Me.m_dtGiftCard.ActiveColumn) = value
			End Set
		End Property
		
	End Class
	
	'''<summary>
	'''Row event argument class
	'''</summary>
	Public Class clsDtGiftCardRowChangeEventArgs
		Inherits EventArgs
		
		Private eventRow As clsDrGiftCard
		
		''' <summary>
		''' Both fields are set only in the constructor and exposed read-only, so the args never
		''' change after they are raised.
		''' </summary>
		Private eventAction As DataRowAction
		
		Public Sub New(row As clsDrGiftCard, action As DataRowAction)
			Me.eventRow = row
			Me.eventAction = action
		End Sub
		
		Public ReadOnly Property Row As clsDrGiftCard
			Get
				Return Me.eventRow
			End Get
		End Property
		
		Public ReadOnly Property Action As DataRowAction
			Get
				Return Me.eventAction
			End Get
		End Property
		
	End Class
	
End Class

'''<summary>
'''Represents a strongly typed in-memory cache of data.
'''</summary>
Public Class clsDsGiftCard
	Inherits DataSet
	
	''' <summary>
	''' Cached typed table returned by GiftCard; InitVars must refresh it whenever Tables changes,
	''' or it would keep pointing at a table no longer in the set.
	''' </summary>
	Private dtGiftCard As clsDbGiftCard.clsDtGiftCard
	
	''' <summary>
	''' Default mode, so the schema travels with the data unless a caller changes it.
	''' </summary>
	Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Public Sub New()
		MyBase.New
		' InitClass runs between BeginInit and EndInit, and the schema handlers are attached only
		' afterwards.
		Me.BeginInit
		Me.InitClass
		Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
		' One handler serves both collections; it reacts only to removals, as SchemaChanged shows.
		AddHandler Me.Tables.CollectionChanged, schemaChangedHandler
		AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
		Me.EndInit
	End Sub
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		' Passing false keeps the base constructor from building the schema itself, leaving that
		' to the branches below.
		MyBase.New(info, context, false)
		' In the binary form the base has already restored the tables, so only the dataset field
		' is rebound; InitVars(false) leaves the table's column fields as they are.
		If (Me.IsBinarySerialized(info, context) = true) Then
			Me.InitVars(false)
			Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
			AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
			AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
			Return
		End If
		Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)),String)
		' With the schema included, it is read into a plain DataSet, the GiftCard table is wrapped
		' in the typed table, dataset-level settings are copied, and Merge with
		' MissingSchemaAction.Add brings in any other tables before the fields are bound.
		If (Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then
			Dim ds As DataSet = New DataSet()
			ds.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
			If (Not (ds.Tables("GiftCard")) Is Nothing) Then
				MyBase.Tables.Add(New clsDbGiftCard.clsDtGiftCard(ds.Tables("GiftCard")))
			End If
			Me.DataSetName = ds.DataSetName
			Me.Prefix = ds.Prefix
			Me.Namespace = ds.Namespace
			Me.Locale = ds.Locale
			Me.CaseSensitive = ds.CaseSensitive
			Me.EnforceConstraints = ds.EnforceConstraints
			Me.Merge(ds, false, System.Data.MissingSchemaAction.Add)
			Me.InitVars
		Else
			Me.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
		End If
		' Row data is loaded only after the schema above is in place.
		Me.GetSerializationData(info, context)
		Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
		AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
		AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
	End Sub
	
	''' <summary>
	''' Can be Nothing after the GiftCard table is removed from Tables.
	''' </summary>
	<System.ComponentModel.Browsable(false),  _
	System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)>  _
	Public ReadOnly Property GiftCard() As clsDbGiftCard.clsDtGiftCard
		Get
			Return Me.dtGiftCard
		End Get
	End Property
	
	<System.ComponentModel.BrowsableAttribute(true),  _
	System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)>  _
	Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
		Get
			Return Me._schemaSerializationMode
		End Get
		Set
			Me._schemaSerializationMode = value
		End Set
	End Property
	
	''' <summary>
	''' Shadowed only to hide the collection from designer serialization; it returns the base
	''' collection unchanged.
	''' </summary>
	<System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
	Public Shadows ReadOnly Property Tables() As System.Data.DataTableCollection
		Get
			Return MyBase.Tables
		End Get
	End Property
	
	<System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
	Public Shadows ReadOnly Property Relations() As System.Data.DataRelationCollection
		Get
			Return MyBase.Relations
		End Get
	End Property
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Protected Overrides Sub InitializeDerivedDataSet()
		' Rebuilds the default schema the same way as the parameterless constructor, but attaches
		' no schema handlers.
		Me.BeginInit
		Me.InitClass
		Me.EndInit
	End Sub
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Public Overrides Function Clone() As System.Data.DataSet
		' The base clone is created through this type, so the cast holds; InitVars binds the
		' clone's own table, and the serialization mode is carried over explicitly.
		Dim cln As clsDsGiftCard = CType(MyBase.Clone,clsDsGiftCard)
		cln.InitVars
		cln.SchemaSerializationMode = Me.SchemaSerializationMode
		Return cln
	End Function
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Protected Overrides Function ShouldSerializeTables() As Boolean
		Return false
	End Function
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Protected Overrides Function ShouldSerializeRelations() As Boolean
		Return false
	End Function
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Protected Overrides Sub ReadXmlSerializable(ByVal reader As System.Xml.XmlReader)
		' Reset clears the current schema first so the GiftCard table added next does not collide
		' with the one made in InitClass.
		If (Me.DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema) Then
			Me.Reset
			Dim ds As DataSet = New DataSet()
			ds.ReadXml(reader)
			If (Not (ds.Tables("GiftCard")) Is Nothing) Then
				MyBase.Tables.Add(New clsDbGiftCard.clsDtGiftCard(ds.Tables("GiftCard")))
			End If
			Me.DataSetName = ds.DataSetName
			Me.Prefix = ds.Prefix
			Me.Namespace = ds.Namespace
			Me.Locale = ds.Locale
			Me.CaseSensitive = ds.CaseSensitive
			Me.EnforceConstraints = ds.EnforceConstraints
			Me.Merge(ds, false, System.Data.MissingSchemaAction.Add)
			Me.InitVars
		Else
			Me.ReadXml(reader)
			Me.InitVars
		End If
	End Sub
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
		Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
		Me.WriteXmlSchema(New System.Xml.XmlTextWriter(stream, Nothing))
		' Rewinds after writing; without this the reader would start at the end of the stream and
		' read nothing.
		stream.Position = 0
		Return System.Xml.Schema.XmlSchema.Read(New System.Xml.XmlTextReader(stream), Nothing)
	End Function
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Friend Overloads Sub InitVars()
		Me.InitVars(true)
	End Sub
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Friend Overloads Sub InitVars(ByVal initTable As Boolean)
		' Yields Nothing if no table named "GiftCard" exists; a table with that name that is not
		' clsDtGiftCard makes the cast throw.
		Me.dtGiftCard = CType(MyBase.Tables("GiftCard"),clsDbGiftCard.clsDtGiftCard)
		' Callers pass false when the table's column fields need not be re-read.
		If (initTable = true) Then
			If (Not (Me.dtGiftCard) Is Nothing) Then
				Me.dtGiftCard.InitVars
			End If
		End If
	End Sub
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Private Sub InitClass()
		' Dataset name, namespace and constraint settings come before the table is created and
		' added.
		Me.DataSetName = "GiftCard"
		Me.Prefix = ""
		Me.Namespace = "http://tempuri.org/GiftCard.xsd"
		Me.EnforceConstraints = true
		Me.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
		Me.dtGiftCard = New clsDbGiftCard.clsDtGiftCard()
		MyBase.Tables.Add(Me.dtGiftCard)
	End Sub
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Private Function ShouldSerializeGiftCard() As Boolean
		Return false
	End Function
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
		' After a removal the field is re-read, so GiftCard turns Nothing instead of pointing at a
		' detached table.
		If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
			Me.InitVars
		End If
	End Sub
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Public Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
		Dim ds As clsDsGiftCard = New clsDsGiftCard()
		Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType()
		Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence()
		Dim any As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
		any.Namespace = ds.Namespace
		sequence.Items.Add(any)
		type.Particle = sequence
		Dim dsSchema As System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
		If xs.Contains(dsSchema.TargetNamespace) Then
			Dim s1 As System.IO.MemoryStream = New System.IO.MemoryStream()
			Dim s2 As System.IO.MemoryStream = New System.IO.MemoryStream()
			Try 
				Dim schema As System.Xml.Schema.XmlSchema = Nothing
				dsSchema.Write(s1)
				Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
				Do While schemas.MoveNext
					schema = CType(schemas.Current,System.Xml.Schema.XmlSchema)
					s2.SetLength(0)
					schema.Write(s2)
					' Equal length is a cheap first filter before comparing bytes.
					If (s1.Length = s2.Length) Then
						s1.Position = 0
						s2.Position = 0
						
						' Both streams advance together; the loop stops at the end of s1 or at the
						' first differing byte. For two 10-byte schemas that differ at byte index
						' 4, s1.Position is left at 5, not 10, so the next schema is tried.
						Do While ((s1.Position <> s1.Length)  _
									AndAlso (s1.ReadByte = s2.ReadByte))
							
							
						Loop
						' Reaching the end of s1 means every byte matched, so the existing schema
						' is kept and nothing is added.
						If (s1.Position = s1.Length) Then
							Return type
						End If
					End If
					
				Loop
			Finally
				If (Not (s1) Is Nothing) Then
					' Both streams are closed even when Return exits from inside the loop.
					s1.Close
				End If
				If (Not (s2) Is Nothing) Then
					s2.Close
				End If
			End Try
		End If
		' Reached when the namespace is absent or no stored schema matched byte for byte.
		xs.Add(dsSchema)
		Return type
	End Function
	
	Public Delegate Sub GiftCardRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbGiftCard.clsDtGiftCardRowChangeEventArgs)
	
End Class
