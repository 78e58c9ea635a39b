Option Strict Off
Option Explicit On

Partial Public NotInheritable Class clsDbPosKit
	Inherits Object
	
	Partial Public Class clsDtPosKit
		Inherits System.Data.TypedTableBase(Of clsDrPosKit)
		
		Protected Overrides Sub OnRowDeleted(ByVal e As System.Data.DataRowChangeEventArgs)
			MyBase.OnRowDeleted(e)
			If (Not (Me.PosKitRowDeletedEvent) Is Nothing) Then
				RaiseEvent PosKitRowDeleted(Me, New clsDtPosKitRowChangeEventArgs(CType(e.Row,clsDrPosKit), e.Action))
			End If
		End Sub
		
		Protected Overrides Sub OnRowDeleting(ByVal e As System.Data.DataRowChangeEventArgs)
			MyBase.OnRowDeleting(e)
			If (Not (Me.PosKitRowDeletingEvent) Is Nothing) Then
				RaiseEvent PosKitRowDeleting(Me, New clsDtPosKitRowChangeEventArgs(CType(e.Row,clsDrPosKit), e.Action))
			End If
		End Sub
		
		Public Sub RemovePosKitRow(ByVal row As clsDrPosKit)
			Me.Rows.Remove(row)
		End Sub
		
		
		Public Delegate Sub PosKitRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPosKitRowChangeEventArgs)
		
	End Class
	
	
	'''<summary>
	'''Represents strongly named DataRow class.
	'''</summary>
	Public Class clsDrPosKit
		Inherits System.Data.DataRow
		
		Private mdtPosKit As clsDtPosKit
		
		Friend Sub New(ByVal rb As System.Data.DataRowBuilder)
			MyBase.New(rb)
			Me.mdtPosKit = CType(Me.Table,clsDtPosKit)
		End Sub
		
		Public Property PosKitID() As System.Guid
			Get
				Dim value As Object = Me(Me.mdtPosKit.PosKitIDColumn)
				If (value Is Nothing) Then
					Return New System.Guid()
				Else 
					Return CType(value,System.Guid)
				End If
			End Get
			Set
				Me(Me.mdtPosKit.PosKitIDColumn) = value
			End Set
		End Property
		
		Public Property ProductCode() As String
			Get
				Try 
					Return CType(Me(Me.mdtPosKit.ProductCodeColumn),String)
				Catch e As System.InvalidCastException
					Throw New System.Data.StrongTypingException("The value for column 'ProductCode' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set
				Me(Me.mdtPosKit.ProductCodeColumn) = value
			End Set
		End Property
		
		Public Function IsProductCodeNull() As Boolean
			Return Me.IsNull(Me.mdtPosKit.ProductCodeColumn)
		End Function
		
		Public Sub SetProductCodeNull()
			Me(Me.mdtPosKit.ProductCodeColumn) = System.Convert.DBNull
		End Sub
		
		Public Property PosKitDescription() As String
			Get
				Return CType(Me(Me.mdtPosKit.PosKitDescriptionColumn),String)
			End Get
			Set
				Me(Me.mdtPosKit.PosKitDescriptionColumn) = value
			End Set
		End Property
		
		Public Property PosKitAltDescription() As String
			Get
				Return CType(Me(Me.mdtPosKit.PosKitAltDescriptionColumn),String)
			End Get
			Set
				Me(Me.mdtPosKit.PosKitAltDescriptionColumn) = value
			End Set
		End Property
		
		Public Property PosKitStartDate() As Date
			Get
				Try 
					Return CType(Me(Me.mdtPosKit.PosKitStartDateColumn),Date)
				Catch e As System.InvalidCastException
					Throw New System.Data.StrongTypingException("The value for column 'PosKitStartDate' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set
				Me(Me.mdtPosKit.PosKitStartDateColumn) = value
			End Set
		End Property
		
		Public Function IsPosKitStartDateNull() As Boolean
			Return Me.IsNull(Me.mdtPosKit.PosKitStartDateColumn)
		End Function
		
		Public Sub SetPosKitStartDateNull()
			Me(Me.mdtPosKit.PosKitStartDateColumn) = System.Convert.DBNull
		End Sub
		
		Public Property PosKitEndDate() As Date
			Get
				Try 
					Return CType(Me(Me.mdtPosKit.PosKitEndDateColumn),Date)
				Catch e As System.InvalidCastException
					Throw New System.Data.StrongTypingException("The value for column 'PosKitEndDate' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set
				Me(Me.mdtPosKit.PosKitEndDateColumn) = value
			End Set
		End Property
		
		Public Function IsPosKitEndDateNull() As Boolean
			Return Me.IsNull(Me.mdtPosKit.PosKitEndDateColumn)
		End Function
		
		Public Sub SetPosKitEndDateNull()
			Me(Me.mdtPosKit.PosKitEndDateColumn) = System.Convert.DBNull
		End Sub
		
		Public Property PosKitDateDependent() As Boolean
			Get
				Return CType(Me(Me.mdtPosKit.PosKitDateDependentColumn),Boolean)
			End Get
			Set
				Me(Me.mdtPosKit.PosKitDateDependentColumn) = value
			End Set
		End Property
		
		Public Property PosKitCost() As Decimal
			Get
				Return CType(Me(Me.mdtPosKit.PosKitCostColumn),Decimal)
			End Get
			Set
				Me(Me.mdtPosKit.PosKitCostColumn) = value
			End Set
		End Property
		
		Public Property PosKitAllowInterchange() As Boolean
			Get
				Return CType(Me(Me.mdtPosKit.PosKitAllowInterchangeColumn),Boolean)
			End Get
			Set
				Me(Me.mdtPosKit.PosKitAllowInterchangeColumn) = value
			End Set
		End Property
		
		Public Property PosKitIsActive() As Boolean
			Get
				Return CType(Me(Me.mdtPosKit.PosKitIsActiveColumn),Boolean)
			End Get
			Set
				Me(Me.mdtPosKit.PosKitIsActiveColumn) = value
			End Set
		End Property
		
		Public Property PosKitCreated() As Date
			Get
				Return CType(Me(Me.mdtPosKit.PosKitCreatedColumn),Date)
			End Get
			Set
				Me(Me.mdtPosKit.PosKitCreatedColumn) = value
			End Set
		End Property
		
		Public Property PosKitModified() As Date
			Get
				Return CType(Me(Me.mdtPosKit.PosKitModifiedColumn),Date)
			End Get
			Set
				Me(Me.mdtPosKit.PosKitModifiedColumn) = value
			End Set
		End Property
		
		Public Property PosKitForeColor() As String
			Get
				Try 
					Return CType(Me(Me.mdtPosKit.PosKitForeColorColumn),String)
				Catch e As System.InvalidCastException
					Throw New System.Data.StrongTypingException("The value for column 'PosKitForeColor' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set
				Me(Me.mdtPosKit.PosKitForeColorColumn) = value
			End Set
		End Property
		
		Public Function IsPosKitForeColorNull() As Boolean
			Return Me.IsNull(Me.mdtPosKit.PosKitForeColorColumn)
		End Function
		
		Public Sub SetPosKitForeColorNull()
			Me(Me.mdtPosKit.PosKitForeColorColumn) = System.Convert.DBNull
		End Sub
		
		Public Property PosKitBackColor() As String
			Get
				Try 
					Return CType(Me(Me.mdtPosKit.PosKitBackColorColumn),String)
				Catch e As System.InvalidCastException
					Throw New System.Data.StrongTypingException("The value for column 'PosKitBackColor' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set
				Me(Me.mdtPosKit.PosKitBackColorColumn) = value
			End Set
		End Property
		
		Public Function IsPosKitBackColorNull() As Boolean
			Return Me.IsNull(Me.mdtPosKit.PosKitBackColorColumn)
		End Function
		
		Public Sub SetPosKitBackColorNull()
			Me(Me.mdtPosKit.PosKitBackColorColumn) = System.Convert.DBNull
		End Sub
		
		Public Property PosKitSortOrder() As Integer
			Get
				Try 
					Return CType(Me(Me.mdtPosKit.PosKitSortOrderColumn),Integer)
				Catch e As System.InvalidCastException
					Throw New System.Data.StrongTypingException("The value for column 'PosKitSortOrder' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set
				Me(Me.mdtPosKit.PosKitSortOrderColumn) = value
			End Set
		End Property
		
		Public Function IsPosKitSortOrderNull() As Boolean
			Return Me.IsNull(Me.mdtPosKit.PosKitSortOrderColumn)
		End Function
		
		Public Sub SetPosKitSortOrderNull()
			Me(Me.mdtPosKit.PosKitSortOrderColumn) = System.Convert.DBNull
		End Sub
	End Class
	
	
	'''<summary>
	'''Row event argument class
	'''</summary>
	Public Class clsDtPosKitRowChangeEventArgs
		Inherits System.EventArgs
		
		Private eventRow As clsDrPosKit
		
		Private eventAction As System.Data.DataRowAction
		
		Public Sub New(ByVal row As clsDrPosKit, ByVal action As System.Data.DataRowAction)
			MyBase.New
			Me.eventRow = row
			Me.eventAction = action
		End Sub
		
		Public ReadOnly Property Row() As clsDrPosKit
			Get
				Return Me.eventRow
			End Get
		End Property
		
		Public ReadOnly Property Action() As System.Data.DataRowAction
			Get
				Return Me.eventAction
			End Get
		End Property
	End Class
End Class

'''<summary>
'''Represents a strongly typed in-memory cache of data.
'''</summary>
Public Class clsDsPosKit
	Inherits System.Data.DataSet
	
	Private dtPosKit As clsDbPosKit.clsDtPosKit
	
	Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
	
	<Global.System.Diagnostics.DebuggerStepThrough()>  _
	Public Sub New()
		MyBase.New
		Me.BeginInit
		Me.InitClass
		Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
		AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
		AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
		Me.EndInit
	End Sub
	
	<Global.System.Diagnostics.DebuggerStepThrough()>  _
	Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
		MyBase.New(info, context, false)
		If (Me.IsBinarySerialized(info, context) = true) Then
			Me.InitVars(false)
			Dim schemaChangedHandler1 As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
			AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
			AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
			Return
		End If
		Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)),String)
		If (Me.DetermineSchemaSerializationMode(info, context) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
			Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
			ds.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
			If (Not (ds.Tables("PosKit")) Is Nothing) Then
				MyBase.Tables.Add(New clsDbPosKit.clsDtPosKit(ds.Tables("PosKit")))
			End If
			Me.DataSetName = ds.DataSetName
			Me.Prefix = ds.Prefix
			Me.Namespace = ds.Namespace
			Me.Locale = ds.Locale
			Me.CaseSensitive = ds.CaseSensitive
			Me.EnforceConstraints = ds.EnforceConstraints
			Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
			Me.InitVars
		Else
			Me.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
		End If
		Me.GetSerializationData(info, context)
		Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
		AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
		AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
	End Sub
	
	<Global.System.ComponentModel.Browsable(false),  _
	 Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
	Public ReadOnly Property PosKit() As clsDbPosKit.clsDtPosKit
		Get
			Return Me.dtPosKit
		End Get
	End Property
	
	<Global.System.ComponentModel.BrowsableAttribute(true),  _
	 Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Visible)>  _
	Public Overrides Property SchemaSerializationMode() As Global.System.Data.SchemaSerializationMode
		Get
			Return Me._schemaSerializationMode
		End Get
		Set
			Me._schemaSerializationMode = value
		End Set
	End Property
	
	<Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
	Public Shadows ReadOnly Property Tables() As Global.System.Data.DataTableCollection
		Get
			Return MyBase.Tables
		End Get
	End Property
	
	<Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
	Public Shadows ReadOnly Property Relations() As Global.System.Data.DataRelationCollection
		Get
			Return MyBase.Relations
		End Get
	End Property
	
	<Global.System.Diagnostics.DebuggerStepThrough()>  _
	Protected Overrides Sub InitializeDerivedDataSet()
		Me.BeginInit
		Me.InitClass
		Me.EndInit
	End Sub
	
	<Global.System.Diagnostics.DebuggerStepThrough()>  _
	Public Overrides Function Clone() As Global.System.Data.DataSet
		Dim cln As clsDsPosKit = CType(MyBase.Clone,clsDsPosKit)
		cln.InitVars
		cln.SchemaSerializationMode = Me.SchemaSerializationMode
		Return cln
	End Function
	
	<Global.System.Diagnostics.DebuggerStepThrough()>  _
	Protected Overrides Function ShouldSerializeTables() As Boolean
		Return false
	End Function
	
	<Global.System.Diagnostics.DebuggerStepThrough()>  _
	Protected Overrides Function ShouldSerializeRelations() As Boolean
		Return false
	End Function
	
	<Global.System.Diagnostics.DebuggerStepThrough()>  _
	Protected Overrides Sub ReadXmlSerializable(ByVal reader As Global.System.Xml.XmlReader)
		If (Me.DetermineSchemaSerializationMode(reader) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
			Me.Reset
			Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
			ds.ReadXml(reader)
			If (Not (ds.Tables("PosKit")) Is Nothing) Then
				MyBase.Tables.Add(New clsDbPosKit.clsDtPosKit(ds.Tables("PosKit")))
			End If
			Me.DataSetName = ds.DataSetName
			Me.Prefix = ds.Prefix
			Me.Namespace = ds.Namespace
			Me.Locale = ds.Locale
			Me.CaseSensitive = ds.CaseSensitive
			Me.EnforceConstraints = ds.EnforceConstraints
			Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
			Me.InitVars
		Else
			Me.ReadXml(reader)
			Me.InitVars
		End If
	End Sub
	
	<Global.System.Diagnostics.DebuggerStepThrough()>  _
	Protected Overrides Function GetSchemaSerializable() As Global.System.Xml.Schema.XmlSchema
		Dim stream As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
		Me.WriteXmlSchema(New Global.System.Xml.XmlTextWriter(stream, Nothing))
		stream.Position = 0
		Return Global.System.Xml.Schema.XmlSchema.Read(New Global.System.Xml.XmlTextReader(stream), Nothing)
	End Function
	
	<Global.System.Diagnostics.DebuggerStepThrough()>  _
	Friend Overloads Sub InitVars()
		Me.InitVars(true)
	End Sub
	
	<Global.System.Diagnostics.DebuggerStepThrough()>  _
	Friend Overloads Sub InitVars(ByVal initTable As Boolean)
		Me.dtPosKit = CType(MyBase.Tables("PosKit"),clsDbPosKit.clsDtPosKit)
		If (initTable = true) Then
			If (Not (Me.dtPosKit) Is Nothing) Then
				Me.dtPosKit.InitVars
			End If
		End If
	End Sub
	
	<Global.System.Diagnostics.DebuggerStepThrough()>  _
	Private Sub InitClass()
		Me.DataSetName = "PosKit"
		Me.Prefix = ""
		Me.Namespace = "http://tempuri.org/PosKit.xsd"
		Me.EnforceConstraints = true
		Me.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
		Me.dtPosKit = New clsDbPosKit.clsDtPosKit()
		MyBase.Tables.Add(Me.dtPosKit)
	End Sub
	
	<Global.System.Diagnostics.DebuggerStepThrough()>  _
	Private Function ShouldSerializePosKit() As Boolean
		Return false
	End Function
	
	<Global.System.Diagnostics.DebuggerStepThrough()>  _
	Private Sub SchemaChanged(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CollectionChangeEventArgs)
		If (e.Action = Global.System.ComponentModel.CollectionChangeAction.Remove) Then
			Me.InitVars
		End If
	End Sub
	
	<Global.System.Diagnostics.DebuggerStepThrough()>  _
	Public Shared Function GetTypedDataSetSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
		Dim ds As clsDsPosKit = New clsDsPosKit()
		Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
		Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
		Dim any As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
		any.Namespace = ds.Namespace
		sequence.Items.Add(any)
		type.Particle = sequence
		Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
		If xs.Contains(dsSchema.TargetNamespace) Then
			Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
			Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
			Try 
				Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
				dsSchema.Write(s1)
				Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
				Do While schemas.MoveNext
					schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
					s2.SetLength(0)
					schema.Write(s2)
					If (s1.Length = s2.Length) Then
						s1.Position = 0
						s2.Position = 0
						
						Do While ((s1.Position <> s1.Length)  _
									AndAlso (s1.ReadByte = s2.ReadByte))
							
							
						Loop
						If (s1.Position = s1.Length) Then
							Return type
						End If
					End If
					
				Loop
			Finally
				If (Not (s1) Is Nothing) Then
					s1.Close
				End If
				If (Not (s2) Is Nothing) Then
					s2.Close
				End If
			End Try
		End If
		xs.Add(dsSchema)
		Return type
	End Function
	
	Public Delegate Sub PosKitRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbPosKit.clsDtPosKitRowChangeEventArgs)
	
End Class
