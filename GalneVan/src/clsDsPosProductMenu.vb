' Typed DataSet holding the PosProductMenu table, as the other clsDs* classes hold theirs.

Public Class clsDsPosProductMenu
    Inherits Global.System.Data.DataSet

    ''' <summary>
    ''' Cached reference to the typed PosProductMenu table. InitVars looks it up by name again, so
    ''' it is Nothing whenever no such table exists in Tables.
    ''' </summary>
    Private dtPosProductMenu As clsDbPosProductMenu.clsDtPosProductMenu

    ''' <summary>
    ''' Field behind the overridden SchemaSerializationMode. InitClass sets it to IncludeSchema, and
    ''' Clone carries it to the copy.
    ''' </summary>
    Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema

    ''' <summary>
    ''' InitClass is bracketed by BeginInit/EndInit, so the typed table is added during
    ''' initialization. SchemaChanged is attached afterwards, so later table removals refresh the
    ''' cached field.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Public Sub New()
        MyBase.New()
        Me.BeginInit()
        Me.InitClass()
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()
    End Sub

    ''' <summary>
    ''' Deserialization constructor. In binary form the base constructor restores everything. In XML
    ''' form the serialized schema string determines how the tables are rebuilt before rows are
    ''' read.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        ' False means the base constructor leaves schema construction to the code below.
        MyBase.New(info, context, False)
        If (Me.IsBinarySerialized(info, context) = True) Then
            ' The base constructor has rebuilt the tables, so only the cached field is rebound.
            ' False bypasses the table's InitVars.
            Me.InitVars(False)
            Dim schemaChangedHandler1 As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' The schema is stored as an XML string under "XmlSchema" and is used by either branch.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)), String)
        ' In IncludeSchema mode the schema goes into a scratch DataSet first, so the
        ' PosProductMenu table can be rebuilt as the typed class ahead of the merge.
        If (Me.DetermineSchemaSerializationMode(info, context) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
            ' A schema lacking PosProductMenu leaves no typed table added, and the PosProductMenu
            ' property returns Nothing.
            If (Not (ds.Tables("PosProductMenu")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbPosProductMenu.clsDtPosProductMenu(ds.Tables("PosProductMenu")))
            End If
            ' The scratch DataSet's name, prefix, namespace, locale, case and constraint settings
            ' are applied before Merge.
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' preserveChanges False with MissingSchemaAction.Add brings in any additional tables
            ' or columns the scratch schema defines.
            Me.Merge(ds, False, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            ' In ExcludeSchema mode the schema is read directly into this instance, and the typed
            ' table is not constructed here.
            Me.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
        End If
        ' Rows load here, once the tables are in place to receive them.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    ''' <summary>
    ''' Typed table accessor. It is hidden from the property grid, and the designer writes the
    ''' table's contents, not the reference.
    ''' </summary>
    <Global.System.ComponentModel.Browsable(False), _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property PosProductMenu() As clsDbPosProductMenu.clsDtPosProductMenu
        Get
            Return Me.dtPosProductMenu
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes only the local field, bypassing the base property.
    ''' </summary>
    <Global.System.ComponentModel.BrowsableAttribute(True), _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property SchemaSerializationMode() As Global.System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set(ByVal value As Global.System.Data.SchemaSerializationMode)
            Me._schemaSerializationMode = value
        End Set
    End Property

    ''' <summary>
    ''' Shadowed purely to hide Tables from designer serialization. It returns the base collection
    ''' itself.
    ''' </summary>
    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Tables() As Global.System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Relations() As Global.System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property

    ''' <summary>
    ''' Repeats the public constructor's InitClass sequence without hooking SchemaChanged.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit()
        Me.InitClass()
        Me.EndInit()
    End Sub

    ''' <summary>
    ''' InitVars binds the copy's field to the table in the copy's own Tables. The mode is copied
    ''' explicitly because this class stores it in its own field.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Public Overrides Function Clone() As Global.System.Data.DataSet
        Dim cln As clsDsPosProductMenu = CType(MyBase.Clone, clsDsPosProductMenu)
        cln.InitVars()
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function

    ''' <summary>
    ''' Returning False stops the designer from emitting Tables. The typed property stands in for
    ''' it.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' XML read path for IXmlSerializable. IncludeSchema mode calls Reset and rebuilds from the
    ''' reader in the same steps as the deserialization constructor. Otherwise the XML is loaded
    ''' into the existing shape.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As Global.System.Xml.XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset()
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ' Schema and rows are read together into the scratch DataSet, and Merge then copies
            ' the rows over.
            ds.ReadXml(reader)
            If (Not (ds.Tables("PosProductMenu")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbPosProductMenu.clsDtPosProductMenu(ds.Tables("PosProductMenu")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, False, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            Me.ReadXml(reader)
            Me.InitVars()
        End If
    End Sub

    ''' <summary>
    ''' Converts this DataSet's schema into an XmlSchema object by round-tripping it through a
    ''' memory stream.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function GetSchemaSerializable() As Global.System.Xml.Schema.XmlSchema
        Dim stream As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
        Me.WriteXmlSchema(New Global.System.Xml.XmlTextWriter(stream, Nothing))
        ' The stream must be rewound, or XmlSchema.Read would start at the end and get nothing.
        stream.Position = 0
        Return Global.System.Xml.Schema.XmlSchema.Read(New Global.System.Xml.XmlTextReader(stream), Nothing)
    End Function

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Friend Overloads Sub InitVars()
        Me.InitVars(True)
    End Sub

    ''' <summary>
    ''' Resolves the table by name and casts it. A same-named table that is not the typed class
    ''' causes an InvalidCastException from CType. initTable False skips the table's own InitVars.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        Me.dtPosProductMenu = CType(MyBase.Tables("PosProductMenu"), clsDbPosProductMenu.clsDtPosProductMenu)
        If (initTable = True) Then
            If (Not (Me.dtPosProductMenu) Is Nothing) Then
                Me.dtPosProductMenu.InitVars()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the default dataset name, empty prefix, namespace, constraint enforcement and
    ''' IncludeSchema, then creates and adds the typed table.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitClass()
        Me.DataSetName = "PosProductMenu"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/PosProductMenu.xsd"
        Me.EnforceConstraints = True
        Me.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
        Me.dtPosProductMenu = New clsDbPosProductMenu.clsDtPosProductMenu()
        MyBase.Tables.Add(Me.dtPosProductMenu)
    End Sub

    ''' <summary>
    ''' Found by the designer through the ShouldSerialize naming convention for the PosProductMenu
    ''' property. False excludes that property from designer output.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Function ShouldSerializePosProductMenu() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Handles removals only. InitVars re-reads Tables, so the field becomes Nothing if
    ''' PosProductMenu was the table removed. Adds and refreshes pass through untouched.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = Global.System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    ''' <summary>
    ''' Returns a complex type wrapping a single xs:any in this DataSet's namespace. The complete
    ''' schema is added to xs unless a byte-identical schema for that namespace already exists
    ''' there.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
        ' A disposable instance supplies the namespace and the schema built by InitClass.
        Dim ds As clsDsPosProductMenu = New clsDsPosProductMenu()
        Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
        Dim any As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        ' The byte comparison is needed only when xs already contains schemas for the same target
        ' namespace.
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
            Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
            Try
                Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                ' This schema is serialized once into s1. Before each candidate is written, s2 is
                ' cleared so no trailing bytes survive from a longer earlier candidate.
                dsSchema.Write(s1)
                Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current, Global.System.Xml.Schema.XmlSchema)
                    s2.SetLength(0)
                    schema.Write(s2)
                    ' Candidates whose length differs are rejected without a byte comparison.
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0

                        ' Halts on the first mismatched byte. For two 800-byte streams differing
                        ' at byte 20, it stops at position 20, nothing is returned, and the next
                        ' candidate follows.
                        Do While ((s1.Position <> s1.Length) _
                                    AndAlso (s1.ReadByte = s2.ReadByte))


                        Loop
                        ' With every byte equal, Position reaches Length and the existing schema
                        ' counts as a match, so dsSchema is not added.
                        If (s1.Position = s1.Length) Then
                            Return type
                        End If
                    End If

                Loop
            Finally
                ' Runs whether the method returns early or falls through, so both streams get
                ' closed.
                If (Not (s1) Is Nothing) Then
                    s1.Close()
                End If
                If (Not (s2) Is Nothing) Then
                    s2.Close()
                End If
            End Try
        End If
        ' Reached when xs lacks the namespace, or when no existing schema compared equal.
        xs.Add(dsSchema)
        Return type
    End Function

End Class
