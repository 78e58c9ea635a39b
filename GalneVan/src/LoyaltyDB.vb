' Defines a typed row and a row-change event-args class for a single "Transaction" table, plus a
' DataSet subclass that hosts that table. The row properties read and write cells through the
' column objects exposed by the owning table, converting them to Decimal, String or Boolean, and
' each column has a matching pair of null-test and null-set methods. The dataset builds its table
' in InitClass and caches it in a field. InitVars re-reads that field after deserialization,
' cloning, XML reads and table removal, so the cached reference follows the table collection.
' GetTypedDataSetSchema publishes the dataset schema into a schema set and adds it only when no
' byte-identical schema is already registered under the same namespace.
Partial Public NotInheritable Class clsDbTransaction
    Partial Public Class clsDrTransaction
        Inherits DataRow
        ''' <summary>
        ''' Owning table whose column objects index every cell below; the accessors look columns up
        ''' through this reference rather than by name, so it must point at the table this row
        ''' belongs to.
        ''' </summary>
        Private m_dtTransaction As clsDtTransaction

        Public Property fldTransactionPrice() As Decimal
            Get
                ' An empty cell holds DBNull, which CType cannot convert to Decimal; the resulting
                ' InvalidCastException is rethrown as StrongTypingException, so callers should
                ' test IsfldTransactionPriceNull before reading.
                Try
                    Return CType(Me(Me.m_dtTransaction.fldTransactionPriceColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldTransactionPrice' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                ' A Decimal can never be null, so this setter cannot clear the cell;
                ' SetfldTransactionPriceNull is the only way to empty it.
                Me(Me.m_dtTransaction.fldTransactionPriceColumn) = value
            End Set
        End Property

        Public Function IsfldTransactionPriceNull() As Boolean
            ' True when the cell holds DBNull, which is what the Set...Null methods write; this is
            ' the guard that keeps the getter from throwing.
            Return Me.IsNull(Me.m_dtTransaction.fldTransactionPriceColumn)
        End Function

        Public Sub SetfldTransactionPriceNull()
            ' Stores DBNull, the value IsNull tests for, rather than Nothing.
            Me(Me.m_dtTransaction.fldTransactionPriceColumn) = System.Convert.DBNull
        End Sub

        Public Property fldTransactionCustomer() As String
            Get
                ' Strings get the same treatment: an empty cell throws StrongTypingException
                ' instead of returning Nothing.
                Try
                    Return CType(Me(Me.m_dtTransaction.fldTransactionCustomerColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldTransactionCustomer' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtTransaction.fldTransactionCustomerColumn) = value
            End Set
        End Property

        Public Function IsfldTransactionCustomerNull() As Boolean
            Return Me.IsNull(Me.m_dtTransaction.fldTransactionCustomerColumn)
        End Function

        Public Sub SetfldTransactionCustomerNull()
            Me(Me.m_dtTransaction.fldTransactionCustomerColumn) = System.Convert.DBNull
        End Sub

        Public Property fldTransactionTareWeight() As Decimal
            Get
                ' Tare weight follows the price column's pattern: an empty cell throws on read,
                ' and clearing it needs the Set...Null method.
                Try
                    Return CType(Me(Me.m_dtTransaction.fldTransactionTareWeightColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldTransactionTareWeight' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtTransaction.fldTransactionTareWeightColumn) = value
            End Set
        End Property

        Public Function IsfldTransactionTareWeightNull() As Boolean
            Return Me.IsNull(Me.m_dtTransaction.fldTransactionTareWeightColumn)
        End Function

        Public Sub SetfldTransactionTareWeightNull()
            Me(Me.m_dtTransaction.fldTransactionTareWeightColumn) = System.Convert.DBNull
        End Sub

        Public Property fldExternalSerial() As String
            Get
                ' The external serial is read like the customer column, so a missing serial must
                ' be detected with IsfldExternalSerialNull.
                Try
                    Return CType(Me(Me.m_dtTransaction.fldExternalSerialColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldExternalSerial' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtTransaction.fldExternalSerialColumn) = value
            End Set
        End Property

        Public Function IsfldExternalSerialNull() As Boolean
            Return Me.IsNull(Me.m_dtTransaction.fldExternalSerialColumn)
        End Function

        Public Sub SetfldExternalSerialNull()
            Me(Me.m_dtTransaction.fldExternalSerialColumn) = System.Convert.DBNull
        End Sub

        Public Property fldIsProcessed() As Boolean
            Get
                ' A null flag is neither True nor False; reading it throws, so three states exist
                ' (True, False, DBNull) and callers must check IsfldIsProcessedNull to treat
                ' "unknown" separately.
                Try
                    Return CType(Me(Me.m_dtTransaction.fldIsProcessedColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldIsProcessed' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtTransaction.fldIsProcessedColumn) = value
            End Set
        End Property

        Public Function IsfldIsProcessedNull() As Boolean
            Return Me.IsNull(Me.m_dtTransaction.fldIsProcessedColumn)
        End Function

        Public Sub SetfldIsProcessedNull()
            Me(Me.m_dtTransaction.fldIsProcessedColumn) = System.Convert.DBNull
        End Sub

        Public Property fldTransactionActualWeight() As Decimal
            Get
                ' Actual weight is stored independently of tare weight; nothing here derives one
                ' from the other.
                Try
                    Return CType(Me(Me.m_dtTransaction.fldTransactionActualWeightColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldTransactionActualWeight' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtTransaction.fldTransactionActualWeightColumn) = value
            End Set
        End Property

        Public Function IsfldTransactionActualWeightNull() As Boolean
            Return Me.IsNull(Me.m_dtTransaction.fldTransactionActualWeightColumn)
        End Function

        Public Sub SetfldTransactionActualWeightNull()
            Me(Me.m_dtTransaction.fldTransactionActualWeightColumn) = System.Convert.DBNull
        End Sub

    End Class

    ''' <summary>
    ''' Carries the affected typed row and the DataRowAction to handlers of
    ''' TransactionRowChangeEventHandler.
    ''' </summary>
    Public Class clsDtTransactionRowChangeEventArgs
        Inherits EventArgs
        Private eventRow As clsDrTransaction
        Private eventAction As DataRowAction

        Public Sub New(ByVal row As clsDrTransaction, ByVal action As DataRowAction)
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrTransaction
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
End Class

Public Class clsDsTransaction
    Inherits DataSet

    ''' <summary>
    ''' Cached typed table; InitVars refreshes it whenever the table collection may have been
    ''' rebuilt, and it is Nothing if no "Transaction" table is present.
    ''' </summary>
    Private dtTransaction As clsDbTransaction.clsDtTransaction
    ''' <summary>
    ''' Starts as IncludeSchema and is kept in this field, so Clone copies it explicitly.
    ''' </summary>
    Private _schemaSerializationMode As SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
    Public Delegate Sub TransactionRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbTransaction.clsDtTransactionRowChangeEventArgs)

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Sub New()
        MyBase.New()
        ' The table is created and added inside the BeginInit/EndInit bracket, and the collection
        ' handlers are attached only afterwards.
        Me.BeginInit()
        Me.InitClass()
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
        ' Passing False leaves schema and data loading to the code below instead of the base
        ' constructor.
        MyBase.New(info, context, False)
        ' Binary payload: the tables already present are kept, and InitVars(False) only rebinds
        ' the cached field without re-running the table's own InitVars.
        If Me.IsBinarySerialized(info, context) = True Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' The XML path carries the schema as a string stored under the key "XmlSchema".
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)), String)
        ' With the schema included, the schema is parsed into a scratch DataSet, its Transaction
        ' table is wrapped in the typed class so the typed accessors work, and the dataset-level
        ' settings are copied over before the remaining schema is merged.
        If (Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As DataSet = New DataSet()
            ds.ReadXmlSchema(New Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("Transaction")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbTransaction.clsDtTransaction(ds.Tables("Transaction")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' Merge with MissingSchemaAction.Add brings in any tables or columns besides
            ' Transaction that the scratch dataset holds.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            Me.ReadXmlSchema(New Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
        End If
        ' Row data is loaded only after the schema exists, so the rows land in the typed table.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        ' Handlers are reattached here because construction through this path skips the public
        ' constructor.
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Transaction() As clsDbTransaction.clsDtTransaction
        Get
            Return Me.dtTransaction
        End Get
    End Property

    <System.ComponentModel.BrowsableAttribute(True), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set
            Me._schemaSerializationMode = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Tables() As DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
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
        ' The base Clone copies the schema, but the clone's cached field is unset, so InitVars
        ' rebinds it; the serialization mode lives in a private field and must be copied by hand.
        Dim cln As clsDsTransaction = CType(MyBase.Clone, clsDsTransaction)
        cln.InitVars()
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        ' Reports that Tables needs no separate serialization.
        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        ' Reports that Relations needs no separate serialization.
        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As Xml.XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            ' Reset empties the existing tables first, so a second read does not add a duplicate
            ' Transaction table.
            Me.Reset()
            Dim ds As DataSet = New DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("Transaction")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbTransaction.clsDtTransaction(ds.Tables("Transaction")))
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
            ' Without an included schema the XML is read into the existing typed table, then the
            ' cached field is rebound.
            Me.ReadXml(reader)
            Me.InitVars()
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function GetSchemaSerializable() As Xml.Schema.XmlSchema
        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
        Me.WriteXmlSchema(New Xml.XmlTextWriter(stream, Nothing))
        ' The stream must be rewound after writing; otherwise the reader would start at the end
        ' and parse nothing.
        stream.Position = 0
        Return Xml.Schema.XmlSchema.Read(New Xml.XmlTextReader(stream), Nothing)
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Friend Overloads Sub InitVars()
        ' The parameterless form also re-runs the table's own InitVars.
        Me.InitVars(True)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        ' Tables(name) returns Nothing when the table is absent, which leaves the field Nothing; a
        ' table of the plain DataTable type would make CType throw.
        Me.dtTransaction = CType(MyBase.Tables("Transaction"), clsDbTransaction.clsDtTransaction)
        If (initTable = True) Then
            If (Not (Me.dtTransaction) Is Nothing) Then
                Me.dtTransaction.InitVars()
            End If
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitClass()
        ' Sets the dataset name, namespace and constraint enforcement, then creates the single
        ' typed table and registers it.
        Me.DataSetName = "Transaction"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/Transaction.xsd"
        Me.EnforceConstraints = True
        Me.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        Me.dtTransaction = New clsDbTransaction.clsDtTransaction()
        MyBase.Tables.Add(Me.dtTransaction)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Function ShouldSerializeTransaction() As Boolean
        ' Reports that the Transaction property needs no separate serialization.
        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        ' Only removals matter: if the Transaction table is removed, InitVars sets the cached
        ' field to Nothing instead of leaving a stale reference.
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As Xml.Schema.XmlSchemaSet) As Xml.Schema.XmlSchemaComplexType
        Dim ds As clsDsTransaction = New clsDsTransaction()
        Dim type As Xml.Schema.XmlSchemaComplexType = New Xml.Schema.XmlSchemaComplexType()
        Dim sequence As Xml.Schema.XmlSchemaSequence = New Xml.Schema.XmlSchemaSequence()
        Dim any As Xml.Schema.XmlSchemaAny = New Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        ' When xs already has schemas for this namespace, each one is serialized and compared byte
        ' for byte with this dataset's schema, and the first identical one ends the search without
        ' adding anything.
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim s2 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Try
                Dim schema As Xml.Schema.XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current, Xml.Schema.XmlSchema)
                    s2.SetLength(0)
                    schema.Write(s2)
                    ' Unequal lengths are rejected without reading. For equal lengths the loop
                    ' stops at the end or at a mismatch; for example, with 10 bytes each and a
                    ' first difference at the fourth byte, Position ends at 4, not 10, so the next
                    ' schema is tried.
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
                ' Runs on the early Return as well, so both buffers are closed on every path.
                If (Not (s1) Is Nothing) Then
                    s1.Close()
                End If
                If (Not (s2) Is Nothing) Then
                    s2.Close()
                End If
            End Try
        End If
        ' Reached when the namespace is absent or no byte-identical schema was found.
        xs.Add(dsSchema)
        Return type
    End Function
End Class
