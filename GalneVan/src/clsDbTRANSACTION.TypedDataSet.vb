' Defines a typed row with strongly typed accessors for five TRANSACTION columns, an
' event-argument class that carries a row and its change action, and a typed DataSet that holds
' the TRANSACTION table. The DataSet caches its typed table in a field. InitVars refreshes that
' cache after construction, cloning, XML reading, deserialization, and the removal of a table or
' relation. The deserialization constructor and ReadXmlSerializable both branch on the schema
' serialization mode. They either rebuild the typed table from a plain DataSet and merge it in, or
' read straight into this instance. GetTypedDataSetSchema adds this DataSet's schema to a schema
' set unless a byte comparison matches one already registered under the same namespace.
Imports System.Text
Imports System.IO
Partial Public NotInheritable Class clsDbTRANSACTION

#Region "clsDrTRANSACTION"
    Partial Public Class clsDrTRANSACTION
        Inherits System.Data.DataRow

#Region "Properties.Column fldTransactionSupplier As String"
        ''' <summary>
        ''' Reads and writes through the row indexer, using the column object from the row's table
        ''' reference. The getter turns a DBNull into a StrongTypingException, so callers should
        ''' test IsfldTransactionSupplierNull before reading.
        ''' </summary>
        Public Property fldTransactionSupplier() As String
            Get
                Try
                    ' CType of DBNull.Value to String raises InvalidCastException, which is the
                    ' only exception caught here. It is passed on as the inner exception.
                    Return CType(Me(Me.m_dtTRANSACTION.fldTransactionSupplierColumn), String)
                Catch e As InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'fldTransactionSupplier' in table 'dtDataTable' is DBNull.", e)

                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.m_dtTRANSACTION.fldTransactionSupplierColumn) = Value

            End Set
        End Property


        ''' <summary>
        ''' Returns True when the stored value is DBNull. A True result means the property getter
        ''' would throw.
        ''' </summary>
        Public Function IsfldTransactionSupplierNull() As Boolean
            Return Me.IsNull(Me.m_dtTRANSACTION.fldTransactionSupplierColumn)

        End Function


        ''' <summary>
        ''' Writes System.Convert.DBNull, the value that IsfldTransactionSupplierNull tests for. If
        ''' the column disallows nulls, the DataRow raises an exception instead.
        ''' </summary>
        Public Sub SetfldTransactionSupplierNull()
            Me(Me.m_dtTRANSACTION.fldTransactionSupplierColumn) = System.Convert.DBNull

        End Sub

#End Region

#Region "Properties.Column fldTransactionTareWeight As Decimal"
        ''' <summary>
        ''' Follows the same pattern as the string columns, with the setter boxing the Decimal into
        ''' the row. A DBNull still fails the cast in the getter, so a missing tare weight is never
        ''' reported as zero.
        ''' </summary>
        Public Property fldTransactionTareWeight() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtTRANSACTION.fldTransactionTareWeightColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'fldTransactionTareWeight' in table 'dtDataTable' is DB" & _
                            "Null.", e)

                End Try
            End Get
            Set(ByVal Value As Decimal)
                Me(Me.m_dtTRANSACTION.fldTransactionTareWeightColumn) = Value

            End Set
        End Property


        Public Function IsfldTransactionTareWeightNull() As Boolean
            Return Me.IsNull(Me.m_dtTRANSACTION.fldTransactionTareWeightColumn)

        End Function


        Public Sub SetfldTransactionTareWeightNull()
            Me(Me.m_dtTRANSACTION.fldTransactionTareWeightColumn) = System.Convert.DBNull

        End Sub

#End Region

#Region "Properties.Column fldTransactionPrice As Decimal"
        ''' <summary>
        ''' Has the same null handling as the tare weight. Check IsfldTransactionPriceNull before
        ''' reading, because an unset price throws rather than returning 0.
        ''' </summary>
        Public Property fldTransactionPrice() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtTRANSACTION.fldTransactionPriceColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'fldTransactionPrice' in table 'dtDataTable' is DBNull.", e)

                End Try
            End Get
            Set(ByVal Value As Decimal)
                Me(Me.m_dtTRANSACTION.fldTransactionPriceColumn) = Value

            End Set
        End Property


        Public Function IsfldTransactionPriceNull() As Boolean
            Return Me.IsNull(Me.m_dtTRANSACTION.fldTransactionPriceColumn)

        End Function


        Public Sub SetfldTransactionPriceNull()
            Me(Me.m_dtTRANSACTION.fldTransactionPriceColumn) = System.Convert.DBNull

        End Sub

#End Region

#Region "Properties.Column fldTransactionCustomer As String"
        ''' <summary>
        ''' Has the same string accessor pattern as the supplier column. The customer column's null
        ''' state is tested and set only through the paired methods below.
        ''' </summary>
        Public Property fldTransactionCustomer() As String
            Get
                Try
                    Return CType(Me(Me.m_dtTRANSACTION.fldTransactionCustomerColumn), String)
                Catch e As InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'fldTransactionCustomer' in table 'dtDataTable' is DBNull.", e)

                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.m_dtTRANSACTION.fldTransactionCustomerColumn) = Value

            End Set
        End Property


        Public Function IsfldTransactionCustomerNull() As Boolean
            Return Me.IsNull(Me.m_dtTRANSACTION.fldTransactionCustomerColumn)

        End Function


        Public Sub SetfldTransactionCustomerNull()
            Me(Me.m_dtTRANSACTION.fldTransactionCustomerColumn) = System.Convert.DBNull

        End Sub

#End Region

#Region "Properties.Column fldExternalSerial As String"
        ''' <summary>
        ''' Has the same string accessor pattern. Reading an unset serial throws
        ''' StrongTypingException, so use IsfldExternalSerialNull to detect the missing case.
        ''' </summary>
        Public Property fldExternalSerial() As String
            Get
                Try
                    Return CType(Me(Me.m_dtTRANSACTION.fldExternalSerialColumn), String)
                Catch e As InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'fldExternalSerial' in table 'dtDataTable' is DBNull.", e)

                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.m_dtTRANSACTION.fldExternalSerialColumn) = Value

            End Set
        End Property


        Public Function IsfldExternalSerialNull() As Boolean
            Return Me.IsNull(Me.m_dtTRANSACTION.fldExternalSerialColumn)

        End Function


        Public Sub SetfldExternalSerialNull()
            Me(Me.m_dtTRANSACTION.fldExternalSerialColumn) = System.Convert.DBNull

        End Sub
#End Region


    End Class
#End Region

#Region "clsDtTRANSACTIONRowChangeEventArgs"
    ''' <summary>
    ''' Carries a typed row and the DataRowAction that affected it. Both are fixed in the
    ''' constructor and exposed only through read-only properties. This is the argument type of the
    ''' TRANSACTIONRowChangeEventHandler delegate at the end of the file.
    ''' </summary>
    Public Class clsDtTRANSACTIONRowChangeEventArgs
        Inherits System.EventArgs

        Private eventRow As clsDbTRANSACTION.clsDrTRANSACTION
        Private eventAction As System.Data.DataRowAction

        Public Sub New(ByVal row As clsDbTRANSACTION.clsDrTRANSACTION, ByVal action As System.Data.DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action

        End Sub

        Public ReadOnly Property Row() As clsDbTRANSACTION.clsDrTRANSACTION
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
#End Region

End Class 'clsDbTRANSACTION

#Region "clsDsTRANSACTION"
''' <summary>
''' Typed DataSet whose schema is one TRANSACTION table. The typed table is reached through the
''' cached field, which every rebuild path must refresh via InitVars.
''' </summary>
Public Class clsDsTRANSACTION
    Inherits System.Data.DataSet
    ''' <summary>
    ''' Cached typed table. After any operation that replaces or removes the table, it must be
    ''' re-read from Tables; otherwise it points at a table no longer in the collection.
    ''' </summary>
    Private dtTRANSACTION As clsDbTRANSACTION.clsDtTRANSACTION
    ''' <summary>
    ''' Backing field for the overridden SchemaSerializationMode, defaulting to IncludeSchema. Clone
    ''' copies it explicitly because the value lives only in this field.
    ''' </summary>
    Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Sub New()
        MyBase.New()
        ' BeginInit and EndInit bracket InitClass. The handlers are attached only after InitClass,
        ' so adding the initial table never reaches SchemaChanged.
        Me.BeginInit()
        Me.InitClass()
        ' One handler serves both collections. SchemaChanged acts only on Remove, refreshing the
        ' cached table.
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()

    End Sub

    ''' <summary>
    ''' Deserialization constructor. It passes False so the base does not build the schema itself;
    ''' the branches below do that instead.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context, False)
        ' In the binary path the tables are already restored, so only the cached field is picked
        ' up. InitVars(False) skips the table's own InitVars, and the early Return skips
        ' GetSerializationData.
        If (Me.IsBinarySerialized(info, context) = True) Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return

        End If

        ' The schema arrives as a string stored under the "XmlSchema" key.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)), String)
        ' For IncludeSchema, the schema is loaded into a temporary DataSet. Its TRANSACTION table,
        ' if present, is wrapped in a new typed table before being added here, so the cached field
        ' ends up with a typed instance.
        If (Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As System.Data.DataSet = New System.Data.DataSet()
            ds.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("TRANSACTION")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbTRANSACTION.clsDtTRANSACTION(ds.Tables("TRANSACTION")))

            End If

            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' Merge with preserveChanges False and MissingSchemaAction.Add brings over any other
            ' tables, columns or relations from the temporary set that this instance lacks.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            Me.InitVars()

        Else
            ' Reads the schema directly into this instance, without the typed-table wrapping used
            ' by the other branch.
            Me.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))

        End If

        ' Loads the row data after whichever schema branch ran. The handlers are attached
        ' afterwards, so loading never triggers SchemaChanged.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler

    End Sub

    ''' <summary>
    ''' Returns the cached field. It becomes Nothing once the table is removed, because
    ''' SchemaChanged then runs InitVars and finds no table named "TRANSACTION".
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property TRANSACTION() As clsDbTRANSACTION.clsDtTRANSACTION
        Get
            Return Me.dtTRANSACTION

        End Get

    End Property

    ''' <summary>
    ''' Overridden with a plain backing field, so the value set in InitClass and copied by Clone is
    ''' what callers see.
    ''' </summary>
    <System.ComponentModel.BrowsableAttribute(True), _
     System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode

        End Get
        Set(ByVal value As System.Data.SchemaSerializationMode)
            Me._schemaSerializationMode = value

        End Set
    End Property

    ''' <summary>
    ''' Shadowed only to mark Tables hidden from designer serialization. It returns the base
    ''' collection unchanged, as Relations below does.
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

    ''' <summary>
    ''' Rebuilds the standard schema through InitClass inside a BeginInit/EndInit bracket when the
    ''' base asks a derived DataSet to initialize itself.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit()
        Me.InitClass()
        Me.EndInit()

    End Sub

    ''' <summary>
    ''' The base Clone returns a copy of this type with schema but no rows. InitVars then points the
    ''' copy's cached field at the copy's own table.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Public Overrides Function Clone() As System.Data.DataSet
        Dim cln As clsDsTRANSACTION = CType(MyBase.Clone, clsDsTRANSACTION)
        cln.InitVars()
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln

    End Function

    ''' <summary>
    ''' Returning False keeps designer serialization from writing Tables; the schema comes from
    ''' InitClass instead. ShouldSerializeRelations below does the same for relations.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False

    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False

    End Function

    ''' <summary>
    ''' Reads XML through the serialization path, choosing between rebuilding from a temporary
    ''' DataSet and reading in place, as the deserialization constructor does.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As System.Xml.XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            ' Reset clears the table built by InitClass first. Without it, adding a second table
            ' named "TRANSACTION" would raise a duplicate-name error.
            Me.Reset()
            Dim ds As System.Data.DataSet = New System.Data.DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("TRANSACTION")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbTRANSACTION.clsDtTRANSACTION(ds.Tables("TRANSACTION")))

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
            ' Reads straight into this instance, then InitVars re-caches whatever TRANSACTION
            ' table the XML produced.
            Me.ReadXml(reader)
            Me.InitVars()

        End If

    End Sub

    ''' <summary>
    ''' Round-trips the DataSet schema through a memory stream to obtain it as an XmlSchema object
    ''' for GetTypedDataSetSchema.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
        Me.WriteXmlSchema(New System.Xml.XmlTextWriter(stream, Nothing))
        ' Rewinds the stream so XmlSchema.Read starts at the first byte written. Without this the
        ' reader would start at the end and find nothing.
        stream.Position = 0
        Return System.Xml.Schema.XmlSchema.Read(New System.Xml.XmlTextReader(stream), Nothing)

    End Function

    ''' <summary>
    ''' The default overload refreshes the cache and also runs the table's own InitVars.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Friend Sub InitVars()
        Me.InitVars(True)

    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Friend Sub InitVars(ByVal initTable As Boolean)
        ' Looks the table up by name. The result is Nothing when no such table exists, and the
        ' CType throws when one exists that is not the typed table class.
        Me.dtTRANSACTION = CType(MyBase.Tables("TRANSACTION"), clsDbTRANSACTION.clsDtTRANSACTION)
        If (initTable = True) Then
            ' The table's InitVars is skipped when the lookup found nothing, such as after the
            ' table was removed.
            If (Not (Me.dtTRANSACTION) Is Nothing) Then
                Me.dtTRANSACTION.InitVars()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Sets the DataSet name, empty prefix, namespace, constraint checking and IncludeSchema mode,
    ''' then creates the single typed table and adds it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitClass()
        Me.DataSetName = "TRANSACTION"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/TRANSACTION.xsd"
        Me.EnforceConstraints = True
        Me.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        Me.dtTRANSACTION = New clsDbTRANSACTION.clsDtTRANSACTION()
        MyBase.Tables.Add(Me.dtTRANSACTION)

    End Sub

    ''' <summary>
    ''' Returns False so designer serialization skips the TRANSACTION property.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Function ShouldSerializeTRANSACTION() As Boolean
        Return False

    End Function

    ''' <summary>
    ''' Refreshes the cache only when a table or relation is removed; Add and Refresh actions are
    ''' ignored.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()

        End If

    End Sub

    ''' <summary>
    ''' Returns a complex type whose sequence holds one xs:any restricted to this DataSet's
    ''' namespace. It adds the full schema to xs unless the comparison below finds a matching schema
    ''' already registered.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
        Dim ds As clsDsTRANSACTION = New clsDsTRANSACTION()
        Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence()
        Dim any As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        ' Only schemas under the same target namespace are compared. If there are none, the schema
        ' is added directly.
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim s2 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Try
                Dim schema As System.Xml.Schema.XmlSchema = Nothing
                ' s1 holds this schema serialized once. s2 is reused for each candidate and
                ' emptied by SetLength(0) before each write.
                dsSchema.Write(s1)
                Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current, System.Xml.Schema.XmlSchema)
                    s2.SetLength(0)
                    schema.Write(s2)
                    ' Bytes are compared only when the lengths agree. For example, a 2048-byte s1
                    ' against a 2050-byte candidate moves straight on to the next candidate.
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0

                        ' Reads one byte from each stream per step, stopping at the first unequal
                        ' pair or when s1 reaches its end.
                        Do While ((s1.Position <> s1.Length) _
                                    AndAlso (s1.ReadByte = s2.ReadByte))


                        Loop
                        ' Reaching the end of s1 counts as a match, so xs is left unchanged and
                        ' the type is returned.
                        If (s1.Position = s1.Length) Then
                            Return type
                        End If
                    End If

                Loop
            Finally
                ' The Finally block closes both streams on every exit, including the early Return
                ' inside the loop.
                If (Not (s1) Is Nothing) Then
                    s1.Close()
                End If
                If (Not (s2) Is Nothing) Then
                    s2.Close()
                End If
            End Try
        End If

        ' Reached when no candidate matched or the namespace was not yet in xs.
        xs.Add(dsSchema)
        Return type
    End Function

    ''' <summary>
    ''' Handler signature for row-change events that pass the typed event-argument class.
    ''' </summary>
    Public Delegate Sub TRANSACTIONRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbTRANSACTION.clsDtTRANSACTIONRowChangeEventArgs)


End Class 'clsDsTRANSACTION
#End Region
