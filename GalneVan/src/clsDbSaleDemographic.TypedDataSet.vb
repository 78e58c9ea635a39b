' A strongly typed ADO.NET DataSet that holds one table named "SaleDemographic", whose rows expose
' the sale-demographic columns as typed properties. clsDsSaleDemographic builds or rebuilds that
' table during construction, deserialization, cloning and XML reading, then calls InitVars to
' point its cached dtSaleDemographic field at whatever table of that name is now in Tables. Rows
' read and write their values through column objects on their owning typed table. The table raises
' SaleDemographicRowDeleting with a typed event-args wrapper. Handlers on the Tables and Relations
' CollectionChanged events rerun InitVars when an entry is removed, so the cached table reference
' follows the collection.
Option Explicit On
Option Strict On

Imports System.Xml
Imports System.Xml.Schema

Partial Public NotInheritable Class clsDbSaleDemographic

    Partial Public Class clsDtSaleDemographic
        Inherits TypedTableBase(Of clsDrSaleDemographic)


        ''' <summary>
        ''' The base call runs first, so ordinary DataTable.RowDeleting listeners are notified
        ''' before the typed event. The typed event is raised only when a handler is attached, and
        ''' it carries the row cast to clsDrSaleDemographic together with the same DataRowAction.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.SaleDemographicRowDeletingEvent) Is Nothing) Then
                RaiseEvent SaleDemographicRowDeleting(Me, New clsDtSaleDemographicRowChangeEventArgs(CType(e.Row, clsDrSaleDemographic), e.Action))
            End If
        End Sub


        ''' <summary>
        ''' DataRowCollection.Remove acts like Delete followed by AcceptChanges. The row is
        ''' therefore gone at once rather than left in the Deleted state, so GetChanges will not
        ''' report it as a pending deletion.
        ''' </summary>
        Public Sub RemoveSaleDemographicRow(ByVal row As clsDrSaleDemographic)
            Me.Rows.Remove(row)
        End Sub


        ''' <summary>
        ''' Handler signature for the typed row events, receiving the row and action wrapped in
        ''' clsDtSaleDemographicRowChangeEventArgs.
        ''' </summary>
        Public Delegate Sub SaleDemographicRowChangeEventHandler(sender As Object, e As clsDbSaleDemographic.clsDtSaleDemographicRowChangeEventArgs)

    End Class


    Public Class clsDrSaleDemographic
        Inherits DataRow

        ''' <summary>
        ''' Typed owner table, cached once at construction; every property below uses its column
        ''' objects to index into this row.
        ''' </summary>
        Private m_dtSaleDemographic As clsDtSaleDemographic

        ''' <summary>
        ''' DataRowBuilder is supplied by DataTable when it creates rows, which is why this
        ''' constructor is Friend. The cast throws InvalidCastException if the owning table is not a
        ''' clsDtSaleDemographic.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.m_dtSaleDemographic = CType(Me.Table, clsDtSaleDemographic)
        End Sub


        ''' <summary>
        ''' Each getter converts the stored object with CType and does no null check, so a column
        ''' holding DBNull throws InvalidCastException on read. Each setter writes through the
        ''' DataRow indexer, which applies the column's type conversion and raises the table's
        ''' column and row change events.
        ''' </summary>
        Public Property SaleDemographicID As Integer
            Get
                Return (CType(Me(Me.m_dtSaleDemographic.SaleDemographicIDColumn), Integer))
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtSaleDemographic.SaleDemographicIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' SaleID is read as a 64-bit Long, while SaleDemographicID is a 32-bit Integer; the stored
        ''' value must convert to that width.
        ''' </summary>
        Public Property SaleID As Long
            Get
                Return (CType(Me(Me.m_dtSaleDemographic.SaleIDColumn), Long))
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtSaleDemographic.SaleIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Reads the flag as Boolean; as with the other getters, a DBNull value makes the
        ''' conversion throw.
        ''' </summary>
        Public Property IsGroup As Boolean
            Get
                Return (CType(Me(Me.m_dtSaleDemographic.IsGroupColumn), Boolean))
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtSaleDemographic.IsGroupColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Stored and returned as free text; no validation of allowed values happens here.
        ''' </summary>
        Public Property Gender As String
            Get
                Return (CType(Me(Me.m_dtSaleDemographic.GenderColumn), String))
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtSaleDemographic.GenderColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Age is held as a String rather than a number, so this property performs no parsing or
        ''' range checking.
        ''' </summary>
        Public Property Age As String
            Get
                Return (CType(Me(Me.m_dtSaleDemographic.AgeColumn), String))
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtSaleDemographic.AgeColumn) = value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' Immutable event payload: both fields are set only in the constructor and exposed read-only.
    ''' </summary>
    Public Class clsDtSaleDemographicRowChangeEventArgs
        Inherits EventArgs

        Private eventRow As clsDrSaleDemographic

        Private eventAction As DataRowAction

        ''' <summary>
        ''' Neither argument is checked, so a Nothing row is passed through unchanged to handlers.
        ''' </summary>
        Public Sub New(ByVal row As clsDrSaleDemographic, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub


        Public ReadOnly Property Row As clsDrSaleDemographic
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


''' <summary>
''' Typed DataSet wrapping the single SaleDemographic table and keeping a direct reference to it.
''' </summary>
Public Class clsDsSaleDemographic
    Inherits DataSet

    ''' <summary>
    ''' Cached typed table, reassigned by InitClass and InitVars. It becomes Nothing once no table
    ''' named "SaleDemographic" remains in Tables.
    ''' </summary>
    Private dtSaleDemographic As clsDbSaleDemographic.clsDtSaleDemographic

    ''' <summary>
    ''' Backing field for the overridden SchemaSerializationMode, which starts as IncludeSchema.
    ''' </summary>
    Private _schemaSerializationMode As SchemaSerializationMode = SchemaSerializationMode.IncludeSchema

#Region "Constructor"

    '-----------------------------------------------------------------------------------------------------------------------
    ' Purpose: Constructor
    '-----------------------------------------------------------------------------------------------------------------------
    <System.Diagnostics.DebuggerStepThrough()>
    Public Sub New()
        MyBase.New()
        ' InitClass runs between BeginInit and EndInit, so the table is added while the DataSet is
        ' marked as initializing. The schema handlers are attached only afterwards, so that setup
        ' is already finished before they are listening.
        Me.BeginInit()
        Me.InitClass()
        Dim schemaChangedDelegate As ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler Me.Tables.CollectionChanged, schemaChangedDelegate
        AddHandler Me.Relations.CollectionChanged, schemaChangedDelegate
        Me.EndInit()
    End Sub


    '-----------------------------------------------------------------------------------------------------------------------
    ' Purpose: Constructor
    '-----------------------------------------------------------------------------------------------------------------------
    <System.Diagnostics.DebuggerStepThrough()>
    Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        ' The False argument tells the base constructor not to construct the schema from info
        ' itself; the branches below decide how the table is restored.
        MyBase.New(info, context, False)
        ' For binary-format data, only the cached field is refreshed (InitVars(False) skips the
        ' table's own InitVars), and the schema handlers are attached before the early return.
        If Me.IsBinarySerialized(info, context) = True Then
            Me.InitVars(False)
            Dim schemaChangedDelegate1 As ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedDelegate1
            AddHandler Me.Relations.CollectionChanged, schemaChangedDelegate1
            Return
        End If
        ' XML-format data stores its schema as a string under the "XmlSchema" key of the
        ' SerializationInfo.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)), String)
        ' With IncludeSchema, the schema is parsed into a scratch DataSet, its SaleDemographic
        ' table is wrapped in the typed table class, and dataset-level settings are copied. Merge
        ' with MissingSchemaAction.Add then brings in any further tables or columns. Otherwise the
        ' schema text is read straight into this instance.
        If Me.DetermineSchemaSerializationMode(info, context) = SchemaSerializationMode.IncludeSchema Then
            Dim ds As New DataSet()
            ds.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
            If Not (ds.Tables("SaleDemographic") Is Nothing) Then
                MyBase.Tables.Add(New clsDbSaleDemographic.clsDtSaleDemographic(ds.Tables("SaleDemographic")))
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
        ' Row data is loaded only after the schema step, because the tables must exist before
        ' their rows can be filled.
        Me.GetSerializationData(info, context)
        ' The handlers are attached last, so the table additions made during deserialization above
        ' happen before they are listening.
        Dim schemaChangedDelegate As ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler Me.Tables.CollectionChanged, schemaChangedDelegate
        AddHandler Me.Relations.CollectionChanged, schemaChangedDelegate
    End Sub

#End Region

    '-----------------------------------------------------------------------------------------------------------------------
    ' Purpose: Table property
    '-----------------------------------------------------------------------------------------------------------------------
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)>
    Public ReadOnly Property SaleDemographic As clsDbSaleDemographic.clsDtSaleDemographic
        Get
            ' Returns the cached field, which is Nothing after the table has been removed, because
            ' SchemaChanged reruns InitVars and the name lookup then fails.
            Return dtSaleDemographic
        End Get
    End Property


    '-----------------------------------------------------------------------------------------------------------------------
    ' Purpose: SchemaSerializationMode property
    '-----------------------------------------------------------------------------------------------------------------------
    <System.ComponentModel.BrowsableAttribute(True)>
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)>
    Public Overrides Property SchemaSerializationMode() As SchemaSerializationMode
        Get
            ' The value lives in the private field instead of in the base class, which is why
            ' Clone copies it explicitly.
            Return Me._schemaSerializationMode
        End Get
        Set(ByVal value As SchemaSerializationMode)
            Me._schemaSerializationMode = value
        End Set
    End Property

    '-----------------------------------------------------------------------------------------------------------------------
    ' Purpose: Tables property
    '-----------------------------------------------------------------------------------------------------------------------
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Tables As DataTableCollection
        Get
            ' Shadows the base property only to hide it from designer serialization; it returns
            ' the same collection.
            Return MyBase.Tables
        End Get
    End Property


    '-----------------------------------------------------------------------------------------------------------------------
    ' Purpose: Relations property
    '-----------------------------------------------------------------------------------------------------------------------
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Relations As DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property


    '-----------------------------------------------------------------------------------------------------------------------
    ' Purpose: Initialize Derived Data Set method
    '-----------------------------------------------------------------------------------------------------------------------
    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Sub InitializeDerivedDataSet()
        ' Rebuilds the default typed shape the same way the public constructor does, but without
        ' attaching the schema handlers.
        Me.BeginInit()
        Me.InitClass()
        Me.EndInit()
    End Sub


    '-----------------------------------------------------------------------------------------------------------------------
    ' Purpose: Clone method
    '-----------------------------------------------------------------------------------------------------------------------
    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function Clone() As DataSet
        ' The base Clone produces an instance of this type with the copied schema. InitVars then
        ' repoints that instance's cached field at the table in its own Tables collection.
        Dim ds As clsDsSaleDemographic = CType(MyBase.Clone(), clsDsSaleDemographic)
        ds.InitVars()
        ds.SchemaSerializationMode = Me.SchemaSerializationMode
        Return ds
    End Function


    '-----------------------------------------------------------------------------------------------------------------------
    ' Purpose: ShouldSerializeTables method
    '-----------------------------------------------------------------------------------------------------------------------
    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Function ShouldSerializeTables() As Boolean
        ' Returning False keeps Tables from being persisted by designer serialization.
        Return False
    End Function


    '-----------------------------------------------------------------------------------------------------------------------
    ' Purpose: ShouldSerializeRelations method
    '-----------------------------------------------------------------------------------------------------------------------
    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function


    '-----------------------------------------------------------------------------------------------------------------------
    ' Purpose: ReadXmlSerializable method
    '-----------------------------------------------------------------------------------------------------------------------
    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Sub ReadXmlSerializable(reader As Xml.XmlReader)
        ' Reset clears existing tables first. Without it, adding a second table named
        ' "SaleDemographic" would throw DuplicateNameException. Here ds.ReadXml loads both schema
        ' and rows into the scratch DataSet, and Merge copies the rows across.
        If Me.DetermineSchemaSerializationMode(reader) = SchemaSerializationMode.IncludeSchema Then
            Me.Reset()
            Dim ds As New DataSet()
            ds.ReadXml(reader)
            If Not (ds.Tables("SaleDemographic") Is Nothing) Then
                MyBase.Tables.Add(New clsDbSaleDemographic.clsDtSaleDemographic(ds.Tables("SaleDemographic")))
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
            ' With ExcludeSchema, the XML is read into this instance's existing tables, and
            ' InitVars then refreshes the cached table reference.
            Me.ReadXml(reader)
            Me.InitVars()
        End If
    End Sub


    '-----------------------------------------------------------------------------------------------------------------------
    ' Purpose: GetSchemaSerializable method
    '-----------------------------------------------------------------------------------------------------------------------
    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Function GetSchemaSerializable() As XmlSchema
        ' The schema is written into memory and rewound to position 0 so that XmlSchema.Read
        ' parses from the start; without the rewind the reader would begin at the end of the
        ' stream. Passing Nothing as the encoding gives the writer its UTF-8 default.
        Dim stream As New System.IO.MemoryStream()
        Me.WriteXmlSchema(New XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return XmlSchema.Read(New XmlTextReader(stream), Nothing)
    End Function


    '-----------------------------------------------------------------------------------------------------------------------
    ' Purpose: InitVars method
    '-----------------------------------------------------------------------------------------------------------------------
    <System.Diagnostics.DebuggerStepThrough()>
    Friend Sub InitVars()
        ' Shorthand that also lets the table run its own InitVars.
        Me.InitVars(True)
    End Sub


    '-----------------------------------------------------------------------------------------------------------------------
    ' Purpose: InitVars method
    '-----------------------------------------------------------------------------------------------------------------------
    <System.Diagnostics.DebuggerStepThrough()>
    Friend Sub InitVars(initTable As Boolean)
        ' Looks up the table by name, yielding Nothing if it is absent. CType throws
        ' InvalidCastException if a plain DataTable with that name is present instead of the typed
        ' table.
        Me.dtSaleDemographic = CType(Me.Tables("SaleDemographic"), clsDbSaleDemographic.clsDtSaleDemographic)
        If initTable = True Then
            If Not (Me.dtSaleDemographic Is Nothing) Then
                Me.dtSaleDemographic.InitVars()
            End If
        End If
    End Sub


    '-----------------------------------------------------------------------------------------------------------------------
    ' Purpose: InitClass method
    '-----------------------------------------------------------------------------------------------------------------------
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitClass()
        ' Sets the default dataset identity and constraint setting, then creates the one typed
        ' table that the SaleDemographic property returns.
        Me.DataSetName = "SaleDemographic"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/SaleDemographic.xsd"
        Me.EnforceConstraints = True
        Me.SchemaSerializationMode = SchemaSerializationMode.IncludeSchema
        Me.dtSaleDemographic = New clsDbSaleDemographic.clsDtSaleDemographic
        MyBase.Tables.Add(Me.dtSaleDemographic)
    End Sub


    '-----------------------------------------------------------------------------------------------------------------------
    ' Purpose: ShouldSerializeSaleDemographic method
    '-----------------------------------------------------------------------------------------------------------------------
    <System.Diagnostics.DebuggerStepThrough()>
    Private Function ShouldSerializeSaleDemographic() As Boolean
        ' Returning False keeps the SaleDemographic property out of designer serialization.
        Return False
    End Function


    '-----------------------------------------------------------------------------------------------------------------------
    ' Purpose: SchemaChanged method
    '-----------------------------------------------------------------------------------------------------------------------
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As ComponentModel.CollectionChangeEventArgs)
        ' Only removals refresh the cache; Add and Refresh actions are ignored. For example,
        ' Tables.Remove("SaleDemographic") leads to InitVars, whose lookup returns Nothing, and
        ' the cached field is cleared.
        If e.Action = ComponentModel.CollectionChangeAction.Remove Then
            Me.InitVars()
        End If
    End Sub


    '-----------------------------------------------------------------------------------------------------------------------
    ' Purpose: Schema method
    '-----------------------------------------------------------------------------------------------------------------------
    <System.Diagnostics.DebuggerStepThrough()>
    Public Shared Function GetTypedDataSetSchema(xs As XmlSchemaSet) As XmlSchemaComplexType
        ' Produces a complex type whose content is an xs:any restricted to this dataset's
        ' namespace. It adds the dataset's schema to xs unless an identical schema is already
        ' registered under the same target namespace.
        Dim ds As New clsDsSaleDemographic()
        Dim type As New XmlSchemaComplexType()
        Dim sequence As New XmlSchemaSequence()
        Dim any As New Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As XmlSchema = ds.GetSchemaSerializable
        ' Each registered schema with the same target namespace is serialized and compared with
        ' the dataset's schema, using length first as a cheap filter. For example, a 1200-byte
        ' dataset schema skips a 1180-byte candidate and compares a 1200-byte candidate byte by
        ' byte.
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As New System.IO.MemoryStream()
            Dim s2 As New System.IO.MemoryStream()
            Try
                Dim schema As XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                While schemas.MoveNext()
                    schema = CType(schemas.Current, XmlSchema)
                    ' Truncating the reused buffer before each write means a shorter schema is not
                    ' padded by bytes left over from a longer earlier one.
                    s2.SetLength(0)
                    schema.Write(s2)
                    If s1.Length = s2.Length Then
                        s1.Position = 0
                        s2.Position = 0

                        ' Both streams advance together, one byte per step, while the bytes read
                        ' from each agree.
                        While s1.Position <> s1.Length _
                            AndAlso s1.ReadByte() = s2.ReadByte()


                        End While

                        ' Reaching the end of s1 counts as a match, so the existing schema is kept
                        ' and nothing is added.
                        If s1.Position = s1.Length Then
                            Return type
                        End If
                    End If

                End While
            Finally
                ' The Finally block closes both streams on every path out of the Try, including
                ' the early Return.
                If s1 IsNot Nothing Then
                    s1.Close()
                End If
                If s2 IsNot Nothing Then
                    s2.Close()
                End If
            End Try
        End If
        ' No identical schema was found, or the namespace was not present at all, so the dataset's
        ' schema is registered.
        xs.Add(dsSchema)
        Return type
    End Function


    ''' <summary>
    ''' Dataset-level delegate with the same signature as the handler type declared inside the table
    ''' class.
    ''' </summary>
    Public Delegate Sub SaleDemographicRowChangeEventHandler(sender As Object, e As clsDbSaleDemographic.clsDtSaleDemographicRowChangeEventArgs)

End Class
