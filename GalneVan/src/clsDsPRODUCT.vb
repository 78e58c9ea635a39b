' Defines a DataSet that holds one typed PRODUCT table and keeps its cached dtPRODUCT reference in
' step with the underlying Tables collection. A new instance runs InitClass between BeginInit and
' EndInit. Deserialization, XML reading and Clone rebuild the content from a schema and then call
' InitVars, which looks the table up by name again. A handler on Tables and Relations refreshes
' that reference whenever an item is removed. GetTypedDataSetSchema publishes the set's schema
' into an XmlSchemaSet, unless a byte-identical schema is already registered under the same target
' namespace.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Xml.Schema

Public Class clsDsPRODUCT
	Inherits DataSet

	''' <summary>
	''' Cached typed reference to the table named PRODUCT, re-read by InitVars; it is Nothing while
	''' no such table is in Tables.
	''' </summary>
	Private dtPRODUCT As clsDbPRODUCT.clsDtPRODUCT

	''' <summary>
	''' Backing field for the overridden SchemaSerializationMode property, starting at
	''' IncludeSchema.
	''' </summary>
	Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema

    <System.Diagnostics.DebuggerStepThrough()>
    Public Sub New()
        MyBase.New()
        BeginInit()
        InitClass()
        ' The handlers are attached only after InitClass has added the table, so that setup step
        ' never reaches SchemaChanged.
        Dim schemaChangedHandler As CollectionChangeEventHandler = AddressOf SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        EndInit()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Passing False for constructSchema leaves schema construction to the branches below.
        MyBase.New(info, context, False)
        ' Binary data already restores the tables, so only the reference is fetched;
        ' InitVars(False) skips the table's own InitVars.
        If (Me.IsBinarySerialized(info, context) = True) Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' Otherwise the schema arrives as an XML string stored under the "XmlSchema" key.
        Dim strSchema As String = CStr(info.GetValue("XmlSchema", GetType(String)))
        ' The schema is loaded into a plain DataSet, and its PRODUCT table is wrapped in the typed
        ' class. The set-level settings are then copied, and Merge with MissingSchemaAction.Add
        ' brings in any other tables.
        If (Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As DataSet = New DataSet()
            ds.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("PRODUCT")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbPRODUCT.clsDtPRODUCT(ds.Tables("PRODUCT")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            Me.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
        End If
        ' Row data is loaded only after the schema exists, so it has tables to fill.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As CollectionChangeEventHandler = AddressOf SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Relations.CollectionChanged, schemaChangedHandler
    End Sub

	<Browsable(False)> _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
	Public ReadOnly Property PRODUCT() As clsDbPRODUCT.clsDtPRODUCT
		Get
			Return Me.dtPRODUCT
		End Get
	End Property

	<BrowsableAttribute(True)> _
	<DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
	Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
		Get
			Return Me._schemaSerializationMode
		End Get
		Set(value As System.Data.SchemaSerializationMode)
            Me._schemaSerializationMode = value
		End Set
	End Property

	''' <summary>
	''' Shadowed only to hide the collection from designer serialization.
	''' </summary>
	<DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
	Public Shadows ReadOnly Property Tables() As DataTableCollection
		Get
			Return MyBase.Tables
		End Get
	End Property

	<DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
	Public Shadows ReadOnly Property Relations() As DataRelationCollection
		Get
			Return MyBase.Relations
		End Get
	End Property

	<System.Diagnostics.DebuggerStepThrough()> _
	Protected Overrides Sub InitializeDerivedDataSet()
		Me.BeginInit()
		Me.InitClass()
		Me.EndInit()
	End Sub

	<System.Diagnostics.DebuggerStepThrough()> _
	Public Overrides Function Clone() As DataSet
        Dim clonedDataSet As clsDsPRODUCT = CType((MyBase.Clone), clsDsPRODUCT)
        ' Points the copy's cached reference at the PRODUCT table in the copy's own Tables
        ' collection.
        clonedDataSet.InitVars()
        ' The mode lives in a field of this class, so it is copied explicitly.
        clonedDataSet.SchemaSerializationMode = SchemaSerializationMode
        Return clonedDataSet
	End Function

	<System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False
	End Function

	<System.Diagnostics.DebuggerStepThrough()> _
	Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
	End Function

	<System.Diagnostics.DebuggerStepThrough()> _
	Protected Overrides Sub ReadXmlSerializable(ByVal reader As XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            ' Reset clears current content first, so reading replaces the PRODUCT table rather
            ' than adding a second one with the same name.
            Me.Reset()
            Dim ds As DataSet = New DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("PRODUCT")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbPRODUCT.clsDtPRODUCT(ds.Tables("PRODUCT")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            ' Without an embedded schema, the XML fills the existing structure, and InitVars then
            ' refreshes the reference.
            Me.ReadXml(reader)
            Me.InitVars()
        End If

	End Sub

	<System.Diagnostics.DebuggerStepThrough()> _
	Protected Overrides Function GetSchemaSerializable() As XmlSchema
		Dim stream As New System.IO.MemoryStream()
		WriteXmlSchema(New XmlTextWriter(stream, Nothing))
		' The stream is rewound after writing so the reader parses the schema from its first byte.
		stream.Position = 0
		Return XmlSchema.Read(New XmlTextReader(stream), Nothing)
	End Function

	<System.Diagnostics.DebuggerStepThrough()> _
	Friend Overloads Sub InitVars()
		' Also runs the table's own InitVars, unlike the InitVars(False) call used for binary
		' data.
		Me.InitVars(True)
	End Sub

	<System.Diagnostics.DebuggerStepThrough()> _
	Friend Overloads Sub InitVars(ByVal initTable As Boolean)
		' The table is looked up by name, so a missing table yields Nothing. A table with that
		' name but of another type makes the CType throw InvalidCastException.
		Me.dtPRODUCT = CType(MyBase.Tables("PRODUCT"), clsDbPRODUCT.clsDtPRODUCT)
		If (initTable = True) Then
			If (Not (Me.dtPRODUCT) Is Nothing) Then
				Me.dtPRODUCT.InitVars()
			End If
		End If
	End Sub

	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitClass()
		Me.DataSetName = "PRODUCT"
		Me.Prefix = ""
		Me.Namespace = "http://tempuri.org/PRODUCT.xsd"
		Me.EnforceConstraints = True
		Me.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
		' This is the only place that creates the typed table; every other path obtains it through
		' InitVars.
		Me.dtPRODUCT = New clsDbPRODUCT.clsDtPRODUCT()
		MyBase.Tables.Add(Me.dtPRODUCT)
	End Sub

	<System.Diagnostics.DebuggerStepThrough()> _
    Private Function ShouldSerializePRODUCT() As Boolean
        ' False keeps the PRODUCT property out of designer serialization.
        Return False
    End Function

	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
		' Only removals matter: the cached reference must not outlive a removed table, and
		' InitVars sets it to Nothing if the table is gone.
		If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
			Me.InitVars()
		End If
	End Sub

	<System.Diagnostics.DebuggerStepThrough()> _
	Public Shared Function GetTypedDataSetSchema(ByVal xs As XmlSchemaSet) As XmlSchemaComplexType
        Dim ds As clsDsPRODUCT = New clsDsPRODUCT()
        ' The returned type is a sequence with one xs:any in this set's namespace; it points at
        ' the schema instead of inlining it.
        Dim type As XmlSchemaComplexType = New XmlSchemaComplexType()
		Dim sequence As XmlSchemaSequence = New XmlSchemaSequence()
		Dim any As XmlSchemaAny = New XmlSchemaAny()
		any.Namespace = ds.Namespace
		sequence.Items.Add(any)
		type.Particle = sequence
		Dim dsSchema As XmlSchema = ds.GetSchemaSerializable
		' A schema may already exist under this namespace, so each registered schema is serialized
		' and compared byte for byte with this one.
		If xs.Contains(dsSchema.TargetNamespace) Then
			Dim s1 As New System.IO.MemoryStream()
			Dim s2 As New System.IO.MemoryStream()
			Try
				Dim schema As XmlSchema = Nothing
				dsSchema.Write(s1)
				Dim schemas As IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
				Do While schemas.MoveNext
					schema = CType(schemas.Current, XmlSchema)
					s2.SetLength(0)
					schema.Write(s2)
					' Lengths are compared before bytes. The inner loop stops at the first
					' differing byte, so s1 ends at its Length only on a full match. For example,
					' two matching 500-byte streams finish at Position 500, and the type is
					' returned without adding a duplicate.
					If (s1.Length = s2.Length) Then
						s1.Position = 0
						s2.Position = 0

						Do While ((s1.Position <> s1.Length) _
									AndAlso (s1.ReadByte = s2.ReadByte))


						Loop
						If (s1.Position = s1.Length) Then
							Return type
						End If
					End If

				Loop
			Finally
				If (Not (s1) Is Nothing) Then
					s1.Close()
				End If
				If (Not (s2) Is Nothing) Then
					s2.Close()
				End If
			End Try
		End If
		' Reached when the namespace is new or no registered schema matched.
		xs.Add(dsSchema)
		Return type
	End Function

	''' <summary>
	''' Signature for handlers that receive PRODUCT row-change notifications with the row-change
	''' event arguments.
	''' </summary>
	Public Delegate Sub PRODUCTRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbPRODUCT.clsDtPRODUCTRowChangeEventArgs)
End Class
