' Gives the SALES table typed row access and wraps it in a typed DataSet with a single SALES
' table. The row accessors read and write cells through column objects held by m_dtSALES, convert
' them with CType, and turn a failed cast into a StrongTypingException; paired Is...Null and
' Set...Null members test and store DBNull. clsDsSALES creates its table in InitClass, or rebuilds
' it from serialized XML in the deserializing constructor and in ReadXmlSerializable, and finds it
' again by name through InitVars. Handlers on the Tables and Relations collections call InitVars
' after any removal so the cached table reference follows the collection. GetTypedDataSetSchema
' adds the set's schema to an XmlSchemaSet unless a byte-identical schema for the same namespace
' is already present.
#If False Then ' the older ALLCAPS version of this class stays out (README)
Partial Public NotInheritable Class clsDbSALES
    Partial Public Class clsDrSALES
        Inherits System.Data.DataRow

        'fldSaleHoldComment
        Public Function IsfldSaleHoldCommentNull() As Boolean
            ' Lets callers test for DBNull before reading a typed property, whose getter would
            ' otherwise throw.
            Return Me.IsNull(Me.m_dtSALES.fldSaleHoldCommentColumn)
        End Function

        Public Sub SetfldSaleHoldCommentNull()
            ' Storing DBNull marks the cell as null, which IsfldSaleHoldCommentNull then reports
            ' as True.
            Me(Me.m_dtSALES.fldSaleHoldCommentColumn) = System.Convert.DBNull
        End Sub

        'fldSalesShiftID
        Public Property fldSalesShiftID() As Long
            Get
                Try
                    ' CType on a DBNull cell raises InvalidCastException, which the Catch rethrows
                    ' as StrongTypingException with the original as inner exception. A cell
                    ' holding 42 returns 42L; a DBNull cell throws, so check IsfldSalesShiftIDNull
                    ' first.
                    Return CType(Me(Me.m_dtSALES.fldSalesShiftIDColumn), Long)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'fldSalesShiftID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Long)
                ' Writes through the row indexer, so the value gets the same column validation and
                ' change tracking as any other cell write.
                Me(Me.m_dtSALES.fldSalesShiftIDColumn) = value
            End Set
        End Property

        Public Function IsfldSalesShiftIDNull() As Boolean
            Return Me.IsNull(Me.m_dtSALES.fldSalesShiftIDColumn)
        End Function

        Public Sub SetfldSalesShiftIDNull()
            Me(Me.m_dtSALES.fldSalesShiftIDColumn) = System.Convert.DBNull
        End Sub

        'fldSaleGrandTotalEx
        Public Property fldSaleGrandTotalEx() As Decimal
            Get
                Try
                    ' A stored 12.50 comes back as 12.50D; only DBNull or an unconvertible value
                    ' reaches the Catch.
                    Return CType(Me(Me.m_dtSALES.fldSaleGrandTotalExColumn), Decimal)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'fldSaleGrandTotalEx' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtSALES.fldSaleGrandTotalExColumn) = value
            End Set
        End Property

        Public Function IsfldSaleGrandTotalExNull() As Boolean
            Return Me.IsNull(Me.m_dtSALES.fldSaleGrandTotalExColumn)
        End Function

        Public Sub SetfldSaleGrandTotalExNull()
            Me(Me.m_dtSALES.fldSaleGrandTotalExColumn) = System.Convert.DBNull
        End Sub

        'fldSalePostcode
        Public Property fldSalePostcode() As String
            Get
                Try
                    ' VB's CType of DBNull to String also throws, so a null postcode fails here
                    ' just like the numeric columns do; only a stored empty string reads back as
                    ' "".
                    Return CType(Me(Me.m_dtSALES.fldSalePostcodeColumn), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'fldSalePostcode' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtSALES.fldSalePostcodeColumn) = value
            End Set
        End Property

        Public Function IsfldSalePostcodeNull() As Boolean
            Return Me.IsNull(Me.m_dtSALES.fldSalePostcodeColumn)
        End Function

        Public Sub SetfldSalePostcodeNull()
            Me(Me.m_dtSALES.fldSalePostcodeColumn) = System.Convert.DBNull
        End Sub

        'fldSaleComplete
        Public Property fldSaleComplete() As Boolean
            Get
                Try
                    ' A DBNull cell is a third state distinct from False and can only be seen
                    ' through IsfldSaleCompleteNull, because reading it here throws.
                    Return CType(Me(Me.m_dtSALES.fldSaleCompleteColumn), Boolean)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'fldSaleComplete' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtSALES.fldSaleCompleteColumn) = value
            End Set
        End Property

        Public Function IsfldSaleCompleteNull() As Boolean
            Return Me.IsNull(Me.m_dtSALES.fldSaleCompleteColumn)
        End Function

        Public Sub SetfldSaleCompleteNull()
            Me(Me.m_dtSALES.fldSaleCompleteColumn) = System.Convert.DBNull
        End Sub

        'fldSaleInTender
        Public Property fldSaleInTender() As String
            Get
                Try
                    ' Same read pattern as fldSalePostcode: DBNull throws rather than yielding
                    ' Nothing.
                    Return CType(Me(Me.m_dtSALES.fldSaleInTenderColumn), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'fldSaleInTender' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtSALES.fldSaleInTenderColumn) = value
            End Set
        End Property

        Public Function IsfldSaleInTenderNull() As Boolean
            Return Me.IsNull(Me.m_dtSALES.fldSaleInTenderColumn)
        End Function

        Public Sub SetfldSaleInTenderNull()
            Me(Me.m_dtSALES.fldSaleInTenderColumn) = System.Convert.DBNull
        End Sub

        'fldSaleTaxTotal
        Public Property fldSaleTaxTotal() As Decimal
            Get
                Try
                    ' Same read pattern as fldSaleGrandTotalEx, applied to the tax total column.
                    Return CType(Me(Me.m_dtSALES.fldSaleTaxTotalColumn), Decimal)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'fldSaleTaxTotal' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtSALES.fldSaleTaxTotalColumn) = value
            End Set
        End Property

        Public Function IsfldSaleTaxTotalNull() As Boolean
            Return Me.IsNull(Me.m_dtSALES.fldSaleTaxTotalColumn)
        End Function

        Public Sub SetfldSaleTaxTotalNull()
            Me(Me.m_dtSALES.fldSaleTaxTotalColumn) = System.Convert.DBNull
        End Sub

    End Class

    ''' <summary>
    ''' Carries the affected row and the DataRowAction for a row-change notification; both are fixed
    ''' in the constructor and exposed read-only.
    ''' </summary>
    Public Class clsDtSALESRowChangeEventArgs
        Inherits System.EventArgs

        Private eventRow As clsDrSALES
        Private eventAction As System.Data.DataRowAction

        Public Sub New(ByVal row As clsDrSALES, ByVal action As System.Data.DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrSALES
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
#End If

''' <summary>
''' Typed DataSet whose SALES property gives direct access to its one typed table, with the plumbing
''' needed to survive cloning, binary or XML serialization, and designer schema export.
''' </summary>
Public Class clsDsSALES
    Inherits DataSet

    ''' <summary>
    ''' Cached reference to the SALES table; it becomes Nothing once a removal makes InitVars find
    ''' no table of that name.
    ''' </summary>
    Private dtSALES As clsDbSALES.clsDtSALES

    ''' <summary>
    ''' Backing field for the overridden SchemaSerializationMode; the IncludeSchema default makes
    ''' the serialized form carry the schema, which the deserializing paths read back.
    ''' </summary>
    Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Sub New()
        MyBase.New()
        ' BeginInit/EndInit bracket the setup so the table is added while the set is in its
        ' initializing state.
        Me.BeginInit()
        Me.InitClass()
        ' One handler serves both collections; it reacts only to removals.
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Passing False stops the base constructor from building the schema, because the code
        ' below builds it itself.
        MyBase.New(info, context, False)
        ' In binary form the base constructor has already restored the tables, so only the dtSALES
        ' lookup is needed, without re-initializing the table's columns.
        If (Me.IsBinarySerialized(info, context) = True) Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' The schema travels as an XML string under the key XmlSchema; the data follows separately
        ' and is read by GetSerializationData.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)), String)
        If (Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As DataSet = New DataSet
            ds.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
            ' The schema is first read into a plain DataSet, and its SALES table is wrapped in the
            ' typed table class so column binding goes through that class.
            If (Not (ds.Tables("SALES")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbSALES.clsDtSALES(ds.Tables("SALES")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' MissingSchemaAction.Add brings in every table and relation of the plain set that is
            ' not yet present here, as ordinary untyped objects.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            Me.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
        End If
        ' Runs after the schema exists, so the serialized rows have columns to fill.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        ' Handlers are attached only after the schema is built.
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property SALES() As clsDbSALES.clsDtSALES
        Get
            ' Returns whatever InitVars last found, so callers may get Nothing after the SALES
            ' table has been removed.
            Return Me.dtSALES
        End Get
    End Property

    <System.ComponentModel.Browsable(True), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set(ByVal value As System.Data.SchemaSerializationMode)
            Me._schemaSerializationMode = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Tables() As DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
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
        ' The base Clone copies structure but not rows; InitVars then points the new instance's
        ' dtSALES at its own table rather than at this set's.
        Dim cln As clsDsSALES = CType(MyBase.Clone, clsDsSALES)
        cln.InitVars()
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        ' Together with ShouldSerializeRelations, this keeps the designer from writing the
        ' collections out itself; the SALES property is exposed for that with Content visibility.
        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As System.Xml.XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            ' Reset empties the set before the incoming XML replaces its tables; rebuilding then
            ' follows the same route as the deserializing constructor.
            Me.Reset()
            Dim ds As DataSet = New DataSet
            ds.ReadXml(reader)
            If (Not (ds.Tables("SALES")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbSALES.clsDtSALES(ds.Tables("SALES")))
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
            ' Without an embedded schema, the XML is read against the existing structure, and
            ' InitVars refreshes the cached table afterwards.
            Me.ReadXml(reader)
            Me.InitVars()
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream
        Me.WriteXmlSchema(New System.Xml.XmlTextWriter(stream, Nothing))
        ' Writing leaves the stream at its end, so it is rewound before XmlSchema.Read parses it
        ' from the start.
        stream.Position = 0
        Return System.Xml.Schema.XmlSchema.Read(New System.Xml.XmlTextReader(stream), Nothing)
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Friend Overloads Sub InitVars()
        Me.InitVars(True)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        ' CType requires that any table named SALES is a clsDbSALES.clsDtSALES; a plain DataTable
        ' under that name would raise InvalidCastException here.
        Me.dtSALES = CType(MyBase.Tables("SALES"), clsDbSALES.clsDtSALES)
        ' Passing False only refreshes the cached reference and skips the table's own InitVars.
        If (initTable = True) Then
            If (Not (Me.dtSALES) Is Nothing) Then
                Me.dtSALES.InitVars()
            End If
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitClass()
        ' These values define the DataSetName, Prefix and Namespace that GetSchemaSerializable and
        ' GetTypedDataSetSchema later publish.
        Me.DataSetName = "SALES"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/SALES.xsd"
        Me.EnforceConstraints = True
        Me.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        ' The table is created and cached directly here, so no lookup by name is needed on this
        ' path.
        Me.dtSALES = New clsDbSALES.clsDtSALES
        MyBase.Tables.Add(Me.dtSALES)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Function ShouldSerializeSALES() As Boolean
        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        ' Adds are ignored; after a removal, InitVars looks the table up again, which clears
        ' dtSALES if SALES itself was removed.
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
        ' A throwaway instance supplies the namespace and schema; the returned type is a sequence
        ' holding a single xs:any restricted to that namespace.
        Dim ds As clsDsSALES = New clsDsSALES
        Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType
        Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence
        Dim any As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        ' Skips adding when an equal schema is already registered, since adding the same target
        ' namespace twice could leave duplicate type definitions in the set.
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As System.IO.MemoryStream = New System.IO.MemoryStream
            Dim s2 As System.IO.MemoryStream = New System.IO.MemoryStream
            Try
                Dim schema As System.Xml.Schema.XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current, System.Xml.Schema.XmlSchema)
                    s2.SetLength(0)
                    schema.Write(s2)
                    ' Only schemas of equal serialized length are compared byte by byte; for
                    ' example, two 120-byte schemas that first differ at byte 40 leave s1 at
                    ' position 41, so the next candidate is tried.
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0

                        ' The loop body is empty; each condition check reads one byte from both
                        ' streams and stops at the first mismatch or at the end of s1.
                        Do While ((s1.Position <> s1.Length) _
                                    AndAlso (s1.ReadByte = s2.ReadByte))


                        Loop
                        ' Reaching the end of s1 means every byte matched, so the existing schema
                        ' is reused and nothing is added.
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
        ' Reached when no registered schema for this namespace matches, including when none exists
        ' at all.
        xs.Add(dsSchema)
        Return type
    End Function

    ''' <summary>
    ''' Signature for handlers of SALES row-change events, which receive the row and action through
    ''' clsDtSALESRowChangeEventArgs.
    ''' </summary>
    Public Delegate Sub SALESRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbSALES.clsDtSALESRowChangeEventArgs)

End Class
