''' <summary>
''' Wraps the printer table from clsDbPosPrinter in a typed DataSet that holds exactly one table,
''' named "PosPrinter", and keeps a field pointing at it. The default constructor builds the schema
''' through InitClass. The serialization constructor and ReadXmlSerializable rebuild the data set
''' from binary or XML input and then call InitVars to re-point that field, and the table's column
''' fields, at whatever table now exists. A handler on the Tables and Relations collections calls
''' InitVars again whenever an item is removed. GetSchemaSerializable and GetTypedDataSetSchema
''' expose the data set's XML schema, and the latter adds that schema to a schema set only if an
''' identical one is not already there.
''' </summary>
Public Class clsDsPosPrinter
    Inherits Global.System.Data.DataSet

    ''' <summary>
    ''' Typed view of the "PosPrinter" table that every code path re-reads through InitVars. It is
    ''' Nothing whenever no table of that name is present.
    ''' </summary>
    Private dtPosPrinter As clsDbPosPrinter.clsDtPosPrinter

    Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema

    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Public Sub New()
        ' BeginInit and EndInit bracket the schema setup. The collection handlers are attached
        ' only after InitClass has added the table, and they act only on removals anyway.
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
        ' Passing False for constructSchema leaves all schema building to the code below.
        MyBase.New(info, context, false)
        ' For binary input the base constructor has already restored the tables, so only the data
        ' set's table field is re-pointed. Passing False means the table's own InitVars is not
        ' called on this path.
        If (Me.IsBinarySerialized(info, context) = true) Then
            Me.InitVars(false)
            Dim schemaChangedHandler1 As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' The schema travels as an XML string stored under the key "XmlSchema".
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)),String)
        ' With the schema included, it is first read into a plain DataSet. The "PosPrinter" table
        ' from that DataSet is wrapped in the typed table, the data set settings are copied
        ' across, and the rest is merged in, so this instance ends up typed rather than plain.
        If (Me.DetermineSchemaSerializationMode(info, context) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("PosPrinter")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbPosPrinter.clsDtPosPrinter(ds.Tables("PosPrinter")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' Passing False means incoming values are not kept as pending changes.
            ' MissingSchemaAction.Add adds any table or column from ds that is not present yet.
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            ' Otherwise the schema is read straight into this instance, which reuses the typed
            ' table already created.
            Me.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
        End If
        ' Row data is loaded only after the schema exists, because the rows need their columns to
        ' land in.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    <Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property PosPrinter() As clsDbPosPrinter.clsDtPosPrinter
        Get
            Return Me.dtPosPrinter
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
        ' Base Clone copies the schema, so the clone's field must be re-pointed at its own table.
        ' The serialization mode is copied explicitly because it lives in a private field.
        Dim cln As clsDsPosPrinter = CType(MyBase.Clone,clsDsPosPrinter)
        cln.InitVars
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function

    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        ' Returning False keeps Tables, and below it Relations, out of designer serialization.
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As Global.System.Xml.XmlReader)
        ' The include-schema path calls Reset to clear existing tables and then rebuilds them from
        ' the XML in the same way as the serialization constructor. The other path reads the XML
        ' directly into this instance and then rebinds the fields.
        If (Me.DetermineSchemaSerializationMode(reader) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("PosPrinter")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbPosPrinter.clsDtPosPrinter(ds.Tables("PosPrinter")))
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
        ' Writes the schema to memory and reads it back as an XmlSchema object. The reset to
        ' position 0 is required, because without it the reader would start at the end of the
        ' stream and find nothing.
        Dim stream As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
        Me.WriteXmlSchema(New Global.System.Xml.XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return Global.System.Xml.Schema.XmlSchema.Read(New Global.System.Xml.XmlTextReader(stream), Nothing)
    End Function

    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Friend Overloads Sub InitVars()
        ' The parameterless form also rebinds the table's column fields, which Clone and the XML
        ' readers rely on.
        Me.InitVars(true)
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        ' If no "PosPrinter" table exists the result is Nothing. If a table of that name exists
        ' but is not a clsDtPosPrinter, the cast throws InvalidCastException.
        Me.dtPosPrinter = CType(MyBase.Tables("PosPrinter"),clsDbPosPrinter.clsDtPosPrinter)
        If (initTable = true) Then
            If (Not (Me.dtPosPrinter) Is Nothing) Then
                Me.dtPosPrinter.InitVars
            End If
        End If
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Private Sub InitClass()
        ' Names the data set and adds the single typed table. EnforceConstraints True makes the
        ' non-null column rules apply while data is loaded.
        Me.DataSetName = "PosPrinter"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/PosPrinter.xsd"
        Me.EnforceConstraints = true
        Me.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
        Me.dtPosPrinter = New clsDbPosPrinter.clsDtPosPrinter()
        MyBase.Tables.Add(Me.dtPosPrinter)
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Private Function ShouldSerializePosPrinter() As Boolean
        ' Returning False keeps the PosPrinter property out of designer serialization.
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CollectionChangeEventArgs)
        ' Only removals trigger a refresh. For example, after Tables.Remove("PosPrinter") runs,
        ' InitVars sets the table field to Nothing and the PosPrinter property returns Nothing.
        If (e.Action = Global.System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars
        End If
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
        ' Builds a complex type whose only particle is an xs:any in this data set's namespace,
        ' then makes sure the set holds the full data set schema.
        Dim ds As clsDsPosPrinter = New clsDsPosPrinter()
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
                    ' Two schemas can match only if their serialized lengths are equal, so the
                    ' byte comparison is skipped otherwise.
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0

                        ' Reading stops at the first byte that differs. For example, with 500-byte
                        ' streams that differ at byte 120, s1.Position ends at 121, which is not
                        ' 500, so the next schema in the set is tried.
                        Do While ((s1.Position <> s1.Length)  _
                                    AndAlso (s1.ReadByte = s2.ReadByte))

                        Loop
                        ' Reaching the end of s1 means every byte matched, so an identical schema
                        ' is already in the set and is not added a second time.
                        If (s1.Position = s1.Length) Then
                            Return type
                        End If
                    End If

                Loop
            Finally
                ' The Finally block closes both streams on every exit, including the early Return
                ' inside the loop.
                If (Not (s1) Is Nothing) Then
                    s1.Close
                End If
                If (Not (s2) Is Nothing) Then
                    s2.Close
                End If
            End Try
        End If
        ' Reached when the namespace is absent from the set or no schema in it matched byte for
        ' byte.
        xs.Add(dsSchema)
        Return type
    End Function

    Public Delegate Sub PosPrinterRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbPosPrinter.clsDtPosPrinterRowChangeEventArgs)

End Class
