' Wraps a DataSet around one typed table named "POSKitItem" and keeps the private dtPOSKitItem
' field pointing at whatever table of that name the base Tables collection currently holds.
' Construction, deserialization, cloning and XML reading all end with InitVars, which looks up the
' table again and casts it to clsDbPOSKitItem.clsDtPOSKitItem. A handler on the Tables and
' Relations change events calls InitVars whenever something is removed, so the field does not keep
' a table that has left the set. The shared GetTypedDataSetSchema hands the set's XML schema to a
' schema set without adding a byte-identical duplicate.
Option Strict Off
Option Explicit On

Public Class clsDsPOSKitItem
    Inherits System.Data.DataSet

    ''' <summary>
    ''' Cached typed reference to the table; it is Nothing when InitVars finds no table named
    ''' "POSKitItem".
    ''' </summary>
    Private dtPOSKitItem As clsDbPOSKitItem.clsDtPOSKitItem

    ''' <summary>
    ''' Defaults to IncludeSchema, so serialization writes the schema along with the data unless a
    ''' caller changes it through the property.
    ''' </summary>
    Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Sub New()
        MyBase.New()
        ' BeginInit and EndInit bracket InitClass so the table is set up as one initialization;
        ' the change handlers are attached only after the table has been added.
        Me.BeginInit()
        Me.InitClass()
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context, False)
        ' For binary input the tables are taken as already present, so the field is only rebound,
        ' and InitVars(False) skips the table's own InitVars.
        If (Me.IsBinarySerialized(info, context) = True) Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If

        ' The schema arrives as a string stored under the key "XmlSchema".
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)), String)
        ' With IncludeSchema the schema is first read into a scratch DataSet, so that the
        ' "POSKitItem" table can be wrapped in the typed class before the rest is merged in;
        ' otherwise the schema is read straight into this set.
        If (Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As System.Data.DataSet = New System.Data.DataSet()
            ds.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))

            If (Not (ds.Tables("POSKitItem")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbPOSKitItem.clsDtPOSKitItem(ds.Tables("POSKitItem")))
            End If


            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' Merging with preserveChanges False and MissingSchemaAction.Add copies over the
            ' tables and columns that the typed wrapper did not already bring in.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            Me.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
        End If
        ' Loads the serialized row data only after the schema is in place.
        Me.GetSerializationData(info, context)

        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    ''' <summary>
    ''' Returns the cached field rather than looking the table up, so the value is only as current
    ''' as the last InitVars call.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property POSKitItem() As clsDbPOSKitItem.clsDtPOSKitItem
        Get
            Return Me.dtPOSKitItem
        End Get
    End Property

    <System.ComponentModel.BrowsableAttribute(True), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set(ByVal value As System.Data.SchemaSerializationMode)
            Me._schemaSerializationMode = value
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base member only to hide it from designer serialization; it still returns the
    ''' base collection.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Tables() As System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Relations() As System.Data.DataRelationCollection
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
    Public Overrides Function Clone() As System.Data.DataSet
        ' InitVars rebinds the clone's field to the table inside the clone's own collection, and
        ' the private mode field is copied explicitly.
        Dim cln As clsDsPOSKitItem = CType(MyBase.Clone, clsDsPOSKitItem)
        cln.InitVars()
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln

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
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As System.Xml.XmlReader)
        ' Reset clears the current tables so the typed table can be added again from the scratch
        ' read; the steps then match the deserialization constructor.
        If (Me.DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset()
            Dim ds As System.Data.DataSet = New System.Data.DataSet()
            ds.ReadXml(reader)

            If (Not (ds.Tables("POSKitItem")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbPOSKitItem.clsDtPOSKitItem(ds.Tables("POSKitItem")))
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
            ' Without a schema in the stream, the XML is read into the existing typed table, and
            ' the field is then rebound.
            Me.ReadXml(reader)
            Me.InitVars()
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
        Me.WriteXmlSchema(New System.Xml.XmlTextWriter(stream, Nothing))
        ' Rewinding is required, because otherwise the reader would start at the end of the
        ' written schema and read nothing.
        stream.Position = 0
        Return System.Xml.Schema.XmlSchema.Read(New System.Xml.XmlTextReader(stream), Nothing)
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Friend Overloads Sub InitVars()
        ' The parameterless overload also lets the table initialize its own members.
        Me.InitVars(True)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)

        ' The CType cast throws if a table named "POSKitItem" exists but is not the typed class,
        ' and it yields Nothing if no such table exists.
        Me.dtPOSKitItem = CType(MyBase.Tables("POSKitItem"), clsDbPOSKitItem.clsDtPOSKitItem)
        If (initTable = True) Then
            If (Not (Me.dtPOSKitItem) Is Nothing) Then
                Me.dtPOSKitItem.InitVars()
            End If
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitClass()
        ' These are fixed default names; the XML and deserialization paths overwrite them with
        ' values from the incoming data set.
        Me.DataSetName = "POSKitItem"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/POSKitItem.xsd"
        Me.EnforceConstraints = True
        Me.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema

        Me.dtPOSKitItem = New clsDbPOSKitItem.clsDtPOSKitItem()
        MyBase.Tables.Add(Me.dtPOSKitItem)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Function ShouldSerializePOSKitItem() As Boolean
        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        ' Only removals rebind the field, so a newly added "POSKitItem" table is not picked up
        ' until InitVars runs on another path.
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
        Dim ds As clsDsPOSKitItem = New clsDsPOSKitItem()
        Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence()
        Dim any As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        ' When xs already holds schemas for this target namespace, each one is written out and
        ' compared byte by byte with this set's schema; a match returns early, so repeated calls
        ' add no duplicate.
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim s2 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Try
                Dim schema As System.Xml.Schema.XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current, System.Xml.Schema.XmlSchema)
                    s2.SetLength(0)
                    schema.Write(s2)
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0

                        ' The loop stops at the first differing byte or at the end. For example,
                        ' two 1200-byte schemas that differ at byte 500 stop at position 501,
                        ' which is not 1200, so the next schema is tried.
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

        ' Reached when the namespace is absent from xs or when no stored schema matched byte for
        ' byte.
        xs.Add(dsSchema)
        Return type
    End Function

    ''' <summary>
    ''' Handler signature for row-change events of the typed table; no code in this class raises an
    ''' event of this type.
    ''' </summary>
    Public Delegate Sub POSKitItemRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbPOSKitItem.clsDtPOSKitItemRowChangeEventArgs)

End Class
