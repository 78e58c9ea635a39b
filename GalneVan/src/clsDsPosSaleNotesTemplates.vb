' Wraps the sale-note template table, named "PosSaleNotesTemplates", in a typed DataSet that
' supports both binary and XML serialization. The public constructor creates the table in
' InitClass. The deserialization constructor and ReadXmlSerializable either rebuild the table from
' a schema embedded in the data and merge it in, or read the schema straight into this set. In
' each case InitVars then looks the typed table up again by name. SchemaChanged calls InitVars
' whenever a table or relation is removed, which keeps the cached table field up to date, and
' GetTypedDataSetSchema adds the schema to an XmlSchemaSet only when no identical one is already
' there.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Xml.Schema
Imports System.ComponentModel

Public Class clsDsPosSaleNotesTemplates
	Inherits DataSet
	
	Private dtPosSaleNotesTemplates As clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
	
	''' <summary>
	''' IncludeSchema is the default, so serialized data carries its own schema.
	''' </summary>
	Private _schemaSerializationMode As SchemaSerializationMode = SchemaSerializationMode.IncludeSchema
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Public Sub New()
		' BeginInit and EndInit bracket InitClass, and the schema handlers are attached only after
		' the table has been added.
		MyBase.New
		Me.BeginInit
		Me.InitClass
		Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
		AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
		AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
		Me.EndInit
	End Sub
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		' Passing false tells the base not to build the schema itself. On the binary path the base
		' has already restored the tables, so InitVars(false) only refreshes the table field and
		' leaves the table's column fields untouched.
		MyBase.New(info, context, false)
		If (Me.IsBinarySerialized(info, context) = true) Then
			Me.InitVars(false)
			Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
			AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
			AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
			Return
		End If
		' The "XmlSchema" entry holds the schema text that the XML path reads before any data.
		Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)),String)
		' With an embedded schema, it is parsed into a plain DataSet, the table is wrapped in the
		' typed class, the set-level settings are copied, and Merge with MissingSchemaAction.Add
		' brings in any remaining schema.
		If (Me.DetermineSchemaSerializationMode(info, context) = SchemaSerializationMode.IncludeSchema) Then
			Dim ds As DataSet = New DataSet
			ds.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
			If (Not (ds.Tables("PosSaleNotesTemplates")) Is Nothing) Then
				MyBase.Tables.Add(New clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates(ds.Tables("PosSaleNotesTemplates")))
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
			Me.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
		End If
		' Row data is loaded only after the schema above is in place.
		Me.GetSerializationData(info, context)
		Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
		AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
		AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
	End Sub
	
	<Browsable(false)>  _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>  _
	Public ReadOnly Property PosSaleNotesTemplates() As clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
		Get
			Return Me.dtPosSaleNotesTemplates
		End Get
	End Property
	
	<Browsable(true), _
	DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)>  _
	Public Overrides Property SchemaSerializationMode() As SchemaSerializationMode
		Get
			Return Me._schemaSerializationMode
		End Get
		Set
			Me._schemaSerializationMode = value
		End Set
	End Property
	
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public Shadows ReadOnly Property Tables() As DataTableCollection
		Get
			Return MyBase.Tables
		End Get
	End Property
	
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public Shadows ReadOnly Property Relations() As DataRelationCollection
		Get
			Return MyBase.Relations
		End Get
	End Property
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Protected Overrides Sub InitializeDerivedDataSet()
		Me.BeginInit
		Me.InitClass
		Me.EndInit
	End Sub
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Public Overrides Function Clone() As DataSet
		Dim cln As clsDsPosSaleNotesTemplates = CType(MyBase.Clone,clsDsPosSaleNotesTemplates)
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
	Protected Overrides Sub ReadXmlSerializable(ByVal reader As XmlReader)
		' Reset clears the existing tables first, so adding the rebuilt typed table cannot clash
		' with a table of the same name.
		If (Me.DetermineSchemaSerializationMode(reader) = SchemaSerializationMode.IncludeSchema) Then
			Me.Reset
			Dim ds As DataSet = New DataSet
			ds.ReadXml(reader)
			If (Not (ds.Tables("PosSaleNotesTemplates")) Is Nothing) Then
				MyBase.Tables.Add(New clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates(ds.Tables("PosSaleNotesTemplates")))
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
		Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream
		Me.WriteXmlSchema(New XmlTextWriter(stream, Nothing))
		stream.Position = 0
		Return System.Xml.Schema.XmlSchema.Read(New XmlTextReader(stream), Nothing)
	End Function
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Friend Overloads Sub InitVars()
		Me.InitVars(true)
	End Sub
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Friend Overloads Sub InitVars(ByVal initTable As Boolean)
		Me.dtPosSaleNotesTemplates = CType(MyBase.Tables("PosSaleNotesTemplates"),clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates)
		If (initTable = true) Then
			If (Not (Me.dtPosSaleNotesTemplates) Is Nothing) Then
				Me.dtPosSaleNotesTemplates.InitVars
			End If
		End If
	End Sub
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Private Sub InitClass()
		Me.DataSetName = "PosSaleNotesTemplates"
		Me.Prefix = ""
		Me.Namespace = "http://tempuri.org/PosSaleNotesTemplates.xsd"
		Me.EnforceConstraints = true
		Me.SchemaSerializationMode = SchemaSerializationMode.IncludeSchema
		Me.dtPosSaleNotesTemplates = New clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
		MyBase.Tables.Add(Me.dtPosSaleNotesTemplates)
	End Sub
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Private Function ShouldSerializePosSaleNotesTemplates() As Boolean
		Return false
	End Function
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
		If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
			Me.InitVars
		End If
	End Sub
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Public Shared Function GetTypedDataSetSchema(ByVal xs As XmlSchemaSet) As XmlSchemaComplexType
		Dim ds As clsDsPosSaleNotesTemplates = New clsDsPosSaleNotesTemplates
		Dim type As XmlSchemaComplexType = New XmlSchemaComplexType
		Dim sequence As XmlSchemaSequence = New XmlSchemaSequence
		Dim any As XmlSchemaAny = New XmlSchemaAny
		any.Namespace = ds.Namespace
		sequence.Items.Add(any)
		type.Particle = sequence
		Dim dsSchema As XmlSchema = ds.GetSchemaSerializable
		If xs.Contains(dsSchema.TargetNamespace) Then
			Dim s1 As System.IO.MemoryStream = New System.IO.MemoryStream
			Dim s2 As System.IO.MemoryStream = New System.IO.MemoryStream
			Try 
				Dim schema As XmlSchema = Nothing
				dsSchema.Write(s1)
				Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
				Do While schemas.MoveNext
					schema = CType(schemas.Current,XmlSchema)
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
				' The streams are closed whether the loop returned early on a match or ran to its
				' end.
				If (Not (s1) Is Nothing) Then
					s1.Close
				End If
				If (Not (s2) Is Nothing) Then
					s2.Close
				End If
			End Try
		End If
		' Reached when no identical schema was found, so this set's schema is added to xs.
		xs.Add(dsSchema)
		Return type
	End Function
	
	Public Delegate Sub PosSaleNotesTemplatesRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplatesRowChangeEventArgs)
	
End Class
