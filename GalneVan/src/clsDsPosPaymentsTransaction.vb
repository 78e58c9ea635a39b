' Defines a typed DataSet holding one typed payment-transaction table, with the field
' dtPosPaymentsTransaction kept pointing at whatever table of that name the Tables collection
' currently holds. The parameterless constructor and InitializeDerivedDataSet create the table
' through InitClass. The deserialization constructor, ReadXmlSerializable and Clone either wrap an
' incoming table as the typed table or read into this set, and then call InitVars to rebind the
' field. Handlers on Tables and Relations call InitVars again whenever something is removed, so
' the field never lingers on a detached table. A shared helper registers the set's schema in an
' XmlSchemaSet without adding an identical copy twice.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Xml.Schema

Public Class clsDsPosPaymentsTransaction
    Inherits DataSet

    Private dtPosPaymentsTransaction As clsDbPosPaymentsTransaction.clsDtPosPaymentsTransaction


    ''' <summary>
    ''' Starts as IncludeSchema; InitClass assigns the same value, and Clone copies the current
    ''' value to the copy.
    ''' </summary>
    Private _schemaSerializationMode As SchemaSerializationMode = SchemaSerializationMode.IncludeSchema


    <DebuggerStepThrough()> _
    Public Sub New()
        MyBase.New()
        ' BeginInit/EndInit bracket table creation so the set is initialised as one batch, and the
        ' schema-changed handlers are attached only once the typed table is in place.
        Me.BeginInit()
        Me.InitClass()
        Dim schemaChangedHandler As CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler Tables.CollectionChanged, schemaChangedHandler
        AddHandler Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()
    End Sub

    <DebuggerStepThrough()> _
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context, False)
        ' Binary content is restored by the base constructor, so this branch only rebinds the
        ' field (False skips the table's own InitVars) and attaches the handlers before returning.
        If (Me.IsBinarySerialized(info, context) = True) Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' For XML content the schema text is stored in info under the key XmlSchema.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)), String)
        If (Me.DetermineSchemaSerializationMode(info, context) = SchemaSerializationMode.IncludeSchema) Then
            Dim ds As DataSet = New DataSet()
            ds.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
            ' Only a table named PosPaymentsTransaction is wrapped as the typed table; any other
            ' tables in the schema arrive through the Merge below, which adds missing schema and
            ' does not preserve changes.
            If (Not (ds.Tables("PosPaymentsTransaction")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbPosPaymentsTransaction.clsDtPosPaymentsTransaction(ds.Tables("PosPaymentsTransaction")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            ' Rebinds the field to the typed table added above, or to Nothing if the schema had no
            ' table of that name.
            Me.InitVars()
        Else
            ' Without an embedded schema the schema text is read straight into this set, with no
            ' typed wrapping and no InitVars call.
            Me.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
        End If
        ' Loads the row data from info once the schema is in place, in either branch.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler Tables.CollectionChanged, schemaChangedHandler
        AddHandler Relations.CollectionChanged, schemaChangedHandler
    End Sub

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property PosPaymentsTransaction() As clsDbPosPaymentsTransaction.clsDtPosPaymentsTransaction
        Get
            Return Me.dtPosPaymentsTransaction
        End Get
    End Property

    <BrowsableAttribute(True), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Overrides Property SchemaSerializationMode() As SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set(ByVal value As SchemaSerializationMode)
            Me._schemaSerializationMode = value
        End Set
    End Property

    ''' <summary>
    ''' Re-exposed with Hidden visibility so designer code serialization skips these collections.
    ''' </summary>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Overloads ReadOnly Property Tables() As DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property

    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Overloads ReadOnly Property Relations() As DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property

    <DebuggerStepThrough()>
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit()
        Me.InitClass()
        Me.EndInit()
    End Sub

    <DebuggerStepThrough()> _
    Public Overrides Function Clone() As DataSet
        ' InitVars rebinds the copy's field to the table held in the copy's own Tables collection;
        ' the serialization mode is carried across explicitly.
        Dim cln As clsDsPosPaymentsTransaction = CType(MyBase.Clone, clsDsPosPaymentsTransaction)
        cln.InitVars()
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function

    <DebuggerStepThrough()> _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False
    End Function

    <DebuggerStepThrough()>
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function

    <DebuggerStepThrough()> _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As XmlReader)
        ' With an embedded schema, Reset clears the existing tables and the XML is read into a
        ' scratch DataSet, which is then copied in the same way as in the deserialization
        ' constructor.
        If (Me.DetermineSchemaSerializationMode(reader) = SchemaSerializationMode.IncludeSchema) Then
            Me.Reset()
            Dim ds As DataSet = New DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("PosPaymentsTransaction")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbPosPaymentsTransaction.clsDtPosPaymentsTransaction(ds.Tables("PosPaymentsTransaction")))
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
            ' Otherwise the XML is read directly into this set and the field is rebound
            ' afterwards.
            Me.ReadXml(reader)
            Me.InitVars()
        End If
    End Sub

    <DebuggerStepThrough()> _
    Protected Overrides Function GetSchemaSerializable() As XmlSchema
        ' The schema is written to memory and the stream is rewound to 0, so XmlSchema.Read starts
        ' at its beginning rather than at the end.
        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
        Me.WriteXmlSchema(New XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return XmlSchema.Read(New XmlTextReader(stream), Nothing)
    End Function

    <System.Diagnostics.DebuggerStepThrough()>
    Friend Sub InitVars()
        Me.InitVars(True)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Friend Sub InitVars(ByVal initTable As Boolean)
        ' The table is looked up by name on every call; if it has been removed the indexer yields
        ' Nothing, the field becomes Nothing, and the check below skips the table's InitVars.
        Me.dtPosPaymentsTransaction = CType(MyBase.Tables("PosPaymentsTransaction"), clsDbPosPaymentsTransaction.clsDtPosPaymentsTransaction)
        If (initTable = True) Then
            If (Not (Me.dtPosPaymentsTransaction) Is Nothing) Then
                Me.dtPosPaymentsTransaction.InitVars()
            End If
        End If
    End Sub


    <DebuggerStepThrough()> _
    Private Sub InitClass()
        ' Sets the set's name and namespace and creates the typed table; this is the only place
        ' the table is constructed empty rather than from a source table.
        Me.DataSetName = "PosPaymentsTransaction"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/PosPaymentsTransaction.xsd"
        Me.EnforceConstraints = True
        Me.SchemaSerializationMode = SchemaSerializationMode.IncludeSchema
        Me.dtPosPaymentsTransaction = New clsDbPosPaymentsTransaction.clsDtPosPaymentsTransaction()
        MyBase.Tables.Add(Me.dtPosPaymentsTransaction)
    End Sub

    <DebuggerStepThrough()> _
    Private Function ShouldSerializePosPaymentsTransaction() As Boolean
        Return False
    End Function

    <DebuggerStepThrough()>
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As CollectionChangeEventArgs)
        ' Only removals matter: after the typed table is removed, InitVars sets the field to
        ' Nothing instead of leaving it on a detached table.
        If (e.Action = CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    <DebuggerStepThrough()>
    Public Shared Function GetTypedDataSetSchema(ByVal xs As XmlSchemaSet) As XmlSchemaComplexType
        ' The returned type is a sequence holding one xs:any restricted to the set's namespace;
        ' the set's own schema is added to xs unless an identical one is already there.
        Dim ds As clsDsPosPaymentsTransaction = New clsDsPosPaymentsTransaction()
        Dim type As XmlSchemaComplexType = New XmlSchemaComplexType()
        Dim sequence As XmlSchemaSequence = New XmlSchemaSequence()
        Dim any As XmlSchemaAny = New XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As XmlSchema = ds.GetSchemaSerializable
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim s2 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Try
                Dim sch As XmlSchema = Nothing
                dsSchema.Write(s1)
                ' Each schema registered under the same target namespace is written to s2 and
                ' compared byte for byte with s1.
                Dim schema As IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schema.MoveNext
                    sch = CType(schema.Current, XmlSchema)
                    s2.SetLength(0)
                    sch.Write(s2)
                    ' Lengths are compared first, so for example 1200 bytes against 1180 bytes
                    ' skips the byte loop entirely.
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0

                        ' Advances both streams while bytes match; reaching the end of s1 means
                        ' every byte matched, so the schema is already present and is not added
                        ' again.
                        Do While ((s1.Position <> s1.Length) _
                                    AndAlso (s1.ReadByte = s2.ReadByte))
                        Loop
                        If (s1.Position = s1.Length) Then
                            Return type
                        End If
                    End If
                Loop
            Finally
                ' Both streams are closed even when the early Return leaves the loop.
                If (Not (s1) Is Nothing) Then
                    s1.Close()
                End If
                If (Not (s2) Is Nothing) Then
                    s2.Close()
                End If
            End Try
        End If
        ' Reached when no registered schema matched, or when none existed for the namespace.
        xs.Add(dsSchema)
        Return type
    End Function

    ''' <summary>
    ''' Signature for row-change event handlers, which receive the row and its action as one
    ''' argument.
    ''' </summary>
    Public Delegate Sub PosPaymentsTransactionRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbPosPaymentsTransaction.clsDtPosPaymentsTransactionRowChangeEventArgs)

End Class
