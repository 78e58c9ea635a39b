' Defines a typed ADO.NET dataset for loyalty cards. The table class fixes eight columns with
' their order and nullability, the row class exposes them as typed properties through the table's
' cached column fields, and the event-args class carries a typed row and its action to typed row
' events. clsDsPosLoyaltyCards holds one table named "PosLoyaltyCards" and keeps it in a field. It
' rebuilds that table when deserialized, read from XML or cloned. After each of these, InitVars
' must run so the cached table and column fields point at the live objects.
Option Strict Off
Option Explicit On

Imports System.Xml.Schema

Partial Public NotInheritable Class clsDbPosLoyaltyCards

    Partial Public Class clsDtPosLoyaltyCards
        Inherits TypedTableBase(Of clsDrPosLoyaltyCards)

        ''' <summary>
        ''' Adds a row that was already built, normally from NewPosLoyaltyCardsRow, so that callers
        ''' can fill its properties before the table's constraints check it.
        ''' </summary>
        Overloads Sub AddPosLoyaltyCardsRow(ByVal row As clsDrPosLoyaltyCards)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Builds and appends a row in one call. Because CardIssuedDate and CustomerID arrive as
        ''' value types, this overload always stores a real value in them; to leave them DBNull,
        ''' build the row with NewPosLoyaltyCardsRow and call the Set...Null methods instead.
        ''' </summary>
        Overloads Function AddPosLoyaltyCardsRow(ByVal CardID As System.Guid, ByVal CardNumber As String, ByVal CardActive As Boolean, ByVal CardBalance As Long, ByVal CardCreatedDate As Date, ByVal CardIssuedDate As Date, ByVal CustomerID As Integer, ByVal Notes As String) As clsDrPosLoyaltyCards
            Dim rowclsDrPosLoyaltyCards As clsDrPosLoyaltyCards = CType(Me.NewRow, clsDrPosLoyaltyCards)
            ' The array order must match the column order created in InitClass, because ItemArray
            ' assigns by position. Card ID goes to column 0, CardNumber to column 1, and so on up
            ' to Notes at column 7.
            Dim columnValuesArray() As Object = New Object() {CardID, CardNumber, CardActive, CardBalance, CardCreatedDate, CardIssuedDate, CustomerID, Notes}
            rowclsDrPosLoyaltyCards.ItemArray = columnValuesArray
            Me.Rows.Add(rowclsDrPosLoyaltyCards)
            Return rowclsDrPosLoyaltyCards
        End Function

        ''' <summary>
        ''' The base Clone copies the schema into a new instance made by CreateInstance. InitVars
        ''' then rebinds the cached column fields to the clone's own columns, so the clone's rows do
        ''' not read through columns that belong to this table.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As clsDtPosLoyaltyCards = CType(MyBase.Clone, clsDtPosLoyaltyCards)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Lets base-class copying such as Clone produce this typed class instead of a plain
        ''' DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtPosLoyaltyCards()
        End Function

        ''' <summary>
        ''' Looks up each column by name and caches it in a field. This must run whenever the
        ''' columns already exist but were not created by InitClass, as after Clone or when the
        ''' dataset rebuilds the table from a schema.
        ''' </summary>
        Friend Sub InitVars()
            Me.m_dcCardID = Columns(FieldNameCardID)
            Me.m_dcCardNumber = Columns(FieldNameCardNumber)
            Me.m_dcCardActive = Columns(FieldNameCardActive)
            Me.m_dcCardBalance = Columns(FieldNameCardBalance)
            Me.m_dcCardCreatedDate = Columns(FieldNameCardCreatedDate)
            Me.m_dcCardIssuedDate = Columns(FieldNameCardIssuedDate)
            Me.m_dcCustomerID = Columns(FieldNameCustomerID)
            Me.m_dcNotes = Columns(FieldNameNotes)
        End Sub

        ''' <summary>
        ''' Creates the columns in the order that ItemArray and the value overload of
        ''' AddPosLoyaltyCardsRow rely on. Only CardIssuedDate and CustomerID accept DBNull; every
        ''' other column rejects a row that leaves it null.
        ''' </summary>
        Private Sub InitClass()
            Me.m_dcCardID = New DataColumn(FieldNameCardID, GetType(System.Guid), Nothing, System.Data.MappingType.Element)
            Me.m_dcCardID.AllowDBNull = False
            Me.Columns.Add(Me.m_dcCardID)
            Me.m_dcCardNumber = New DataColumn(FieldNameCardNumber, GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcCardNumber.AllowDBNull = False
            Me.Columns.Add(Me.m_dcCardNumber)
            Me.m_dcCardActive = New DataColumn(FieldNameCardActive, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            Me.m_dcCardActive.AllowDBNull = False
            Me.Columns.Add(Me.m_dcCardActive)
            Me.m_dcCardBalance = New DataColumn(FieldNameCardBalance, GetType(Long), Nothing, System.Data.MappingType.Element)
            Me.m_dcCardBalance.AllowDBNull = False
            Me.Columns.Add(Me.m_dcCardBalance)
            Me.m_dcCardCreatedDate = New DataColumn(FieldNameCardCreatedDate, GetType(Date), Nothing, System.Data.MappingType.Element)
            Me.m_dcCardCreatedDate.AllowDBNull = False
            Me.Columns.Add(Me.m_dcCardCreatedDate)
            Me.m_dcCardIssuedDate = New DataColumn(FieldNameCardIssuedDate, GetType(Date), Nothing, System.Data.MappingType.Element)
            Me.m_dcCardIssuedDate.AllowDBNull = True
            Me.Columns.Add(Me.m_dcCardIssuedDate)
            Me.m_dcCustomerID = New DataColumn(FieldNameCustomerID, GetType(Integer), Nothing, System.Data.MappingType.Element)
            Me.m_dcCustomerID.AllowDBNull = True
            Me.Columns.Add(Me.m_dcCustomerID)
            Me.m_dcNotes = New DataColumn(FieldNameNotes, GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcNotes.AllowDBNull = False
            Me.Columns.Add(Me.m_dcNotes)
        End Sub

        ''' <summary>
        ''' NewRow goes through NewRowFromBuilder, so the cast to the typed row succeeds. The row is
        ''' detached until it is added.
        ''' </summary>
        Public Function NewPosLoyaltyCardsRow() As clsDrPosLoyaltyCards
            Return CType(Me.NewRow, clsDrPosLoyaltyCards)
        End Function

        ''' <summary>
        ''' This override makes every row this table creates a clsDrPosLoyaltyCards, which the casts
        ''' in the row-creating methods and event handlers depend on.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrPosLoyaltyCards(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(clsDrPosLoyaltyCards)
        End Function

        ''' <summary>
        ''' The base event fires first. The typed event is raised only when at least one handler is
        ''' attached, so no typed args are allocated otherwise. The three overrides below follow the
        ''' same pattern.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.PosLoyaltyCardsRowChangedEvent) Is Nothing) Then
                RaiseEvent PosLoyaltyCardsRowChanged(Me, New clsDtPosLoyaltyCardsRowChangeEventArgs(CType(e.Row, clsDrPosLoyaltyCards), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.PosLoyaltyCardsRowChangingEvent) Is Nothing) Then
                RaiseEvent PosLoyaltyCardsRowChanging(Me, New clsDtPosLoyaltyCardsRowChangeEventArgs(CType(e.Row, clsDrPosLoyaltyCards), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.PosLoyaltyCardsRowDeletedEvent) Is Nothing) Then
                RaiseEvent PosLoyaltyCardsRowDeleted(Me, New clsDtPosLoyaltyCardsRowChangeEventArgs(CType(e.Row, clsDrPosLoyaltyCards), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.PosLoyaltyCardsRowDeletingEvent) Is Nothing) Then
                RaiseEvent PosLoyaltyCardsRowDeleting(Me, New clsDtPosLoyaltyCardsRowChangeEventArgs(CType(e.Row, clsDrPosLoyaltyCards), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Removes the row from the collection outright, rather than marking it deleted for a later
        ''' update.
        ''' </summary>
        Public Sub RemovePosLoyaltyCardsRow(ByVal row As clsDrPosLoyaltyCards)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Handler signature for the typed row events; it receives the row already cast to
        ''' clsDrPosLoyaltyCards.
        ''' </summary>
        Public Delegate Sub PosLoyaltyCardsRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPosLoyaltyCardsRowChangeEventArgs)

    End Class


    ''' <summary>
    ''' Typed row whose properties read and write through the owning table's cached DataColumn
    ''' fields instead of looking columns up by name.
    ''' </summary>
    Public Class clsDrPosLoyaltyCards
        Inherits DataRow

        Private m_dtPosLoyaltyCards As clsDtPosLoyaltyCards

        ''' <summary>
        ''' The builder comes from the table's NewRowFromBuilder, so Table is already the typed
        ''' table and the cast holds for the row's whole life.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.m_dtPosLoyaltyCards = CType(Me.Table, clsDtPosLoyaltyCards)
        End Sub

        Public Property CardID() As System.Guid
            Get
                ' The CardID column disallows DBNull, so an added row always holds a Guid here.
                Dim result As Object = Me(Me.m_dtPosLoyaltyCards.CardIDColumn)
                If result Is Nothing Then Return Nothing
                Return CType(result, Guid)
            End Get
            Set(ByVal value As Guid)
                Me(Me.m_dtPosLoyaltyCards.CardIDColumn) = value
            End Set
        End Property

        Public Property CardNumber() As String
            Get
                Return CType(Me(Me.m_dtPosLoyaltyCards.CardNumberColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtPosLoyaltyCards.CardNumberColumn) = value
            End Set
        End Property

        Public Property CardActive() As Boolean
            Get
                Return CType(Me(Me.m_dtPosLoyaltyCards.CardActiveColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtPosLoyaltyCards.CardActiveColumn) = value
            End Set
        End Property

        Public Property CardBalance() As Long
            Get
                Return CType(Me(Me.m_dtPosLoyaltyCards.CardBalanceColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtPosLoyaltyCards.CardBalanceColumn) = value
            End Set
        End Property

        Public Property CardCreatedDate() As Date
            Get
                Return CType(Me(Me.m_dtPosLoyaltyCards.CardCreatedDateColumn), Date)
            End Get
            Set(ByVal value As Date)
                Me(Me.m_dtPosLoyaltyCards.CardCreatedDateColumn) = value
            End Set
        End Property

        Public Property CardIssuedDate() As Date
            Get
                ' A DBNull cell cannot be cast to Date, so the resulting InvalidCastException is
                ' rethrown as StrongTypingException. Callers should test IsCardIssuedDateNull
                ' before reading.
                Try
                    Return CType(Me(Me.m_dtPosLoyaltyCards.CardIssuedDateColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'CardIssuedDate' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Date)
                Me(Me.m_dtPosLoyaltyCards.CardIssuedDateColumn) = value
            End Set
        End Property

        Public Function IsCardIssuedDateNull() As Boolean
            Return Me.IsNull(Me.m_dtPosLoyaltyCards.CardIssuedDateColumn)
        End Function

        ''' <summary>
        ''' Storing DBNull is the only way to clear this column, because the Date setter cannot take
        ''' a null.
        ''' </summary>
        Public Sub SetCardIssuedDateNull()
            Me(Me.m_dtPosLoyaltyCards.CardIssuedDateColumn) = System.Convert.DBNull
        End Sub

        Public Property CustomerID() As Integer
            Get
                ' Same DBNull handling as CardIssuedDate; check IsCustomerIDNull first.
                Try
                    Return CType(Me(Me.m_dtPosLoyaltyCards.CustomerIDColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'CustomerID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPosLoyaltyCards.CustomerIDColumn) = value
            End Set
        End Property

        Public Function IsCustomerIDNull() As Boolean
            Return Me.IsNull(Me.m_dtPosLoyaltyCards.CustomerIDColumn)
        End Function

        Public Sub SetCustomerIDNull()
            Me(Me.m_dtPosLoyaltyCards.CustomerIDColumn) = System.Convert.DBNull
        End Sub

        Public Property Notes() As String
            Get
                Return CType(Me(Me.m_dtPosLoyaltyCards.NotesColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtPosLoyaltyCards.NotesColumn) = value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' Carries the typed row and the DataRowAction, such as Add, Change or Delete, from the table's
    ''' overrides to handlers of the typed events.
    ''' </summary>
    Public Class clsDtPosLoyaltyCardsRowChangeEventArgs
        Inherits EventArgs

        Private eventRow As clsDrPosLoyaltyCards

        Private eventAction As DataRowAction

        Public Sub New(ByVal row As clsDrPosLoyaltyCards, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrPosLoyaltyCards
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


    ''' <summary>
    ''' Typed DataSet that owns a single clsDtPosLoyaltyCards table and keeps the dtPosLoyaltyCards
    ''' field in step with its Tables collection.
    ''' </summary>
    Public Class clsDsPosLoyaltyCards
        Inherits DataSet

        Private dtPosLoyaltyCards As clsDbPosLoyaltyCards.clsDtPosLoyaltyCards

        ''' <summary>
        ''' Kept in a private field, so Clone copies it by hand.
        ''' </summary>
        Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema

        ''' <summary>
        ''' The schema is built between BeginInit and EndInit. The collection handlers are attached
        ''' only after the table is added, and SchemaChanged reacts only to removals anyway.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThrough()>
        Public Sub New()
            MyBase.New()
            BeginInit()
            InitClass()
            Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf SchemaChanged
            AddHandler Tables.CollectionChanged, schemaChangedHandler
            AddHandler Relations.CollectionChanged, schemaChangedHandler
            EndInit()
        End Sub

        <System.Diagnostics.DebuggerStepThrough()>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context, False)
            ' In binary form the base constructor has already restored the tables. InitVars(False)
            ' only rebinds the dataset's table field and leaves the table's column fields as they
            ' are.
            If Me.IsBinarySerialized(info, context) = True Then
                Me.InitVars(False)
                Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
                AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
                AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
                Return
            End If
            ' The schema travels as an XML string in the "XmlSchema" entry.
            Dim strSchema As String = CStr(info.GetValue("XmlSchema", GetType(String)))
            If (Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then
                Dim ds As New DataSet
                ds.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
                ' The table is added only if the schema contains one named "PosLoyaltyCards". If
                ' it does not, the field stays Nothing after InitVars.
                If (Not (ds.Tables("PosLoyaltyCards")) Is Nothing) Then
                    Me.Tables.Add(New clsDbPosLoyaltyCards.clsDtPosLoyaltyCards(ds.Tables("PosLoyaltyCards")))
                End If
                Me.DataSetName = ds.DataSetName
                Me.Prefix = ds.Prefix
                Me.Namespace = ds.Namespace
                Me.Locale = ds.Locale
                Me.CaseSensitive = ds.CaseSensitive
                Me.EnforceConstraints = ds.EnforceConstraints
                ' Merging with MissingSchemaAction.Add brings in any further tables or relations
                ' from the schema that have no typed counterpart here.
                Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
                Me.InitVars()
            Else
                Me.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
            End If
            ' Loads the row data once the schema is in place.
            Me.GetSerializationData(info, context)
            Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
        End Sub

        ''' <summary>
        ''' Returns the cached field, which is Nothing after the table has been removed from Tables.
        ''' </summary>
        <System.ComponentModel.Browsable(False)>
        <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Content)>
        Public ReadOnly Property PosLoyaltyCards() As clsDbPosLoyaltyCards.clsDtPosLoyaltyCards
            Get
                Return Me.dtPosLoyaltyCards
            End Get
        End Property

        <System.ComponentModel.BrowsableAttribute(True)>
        <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)>
        Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
            Get
                Return Me._schemaSerializationMode
            End Get
            Set(ByVal value As System.Data.SchemaSerializationMode)
                Me._schemaSerializationMode = value
            End Set
        End Property

        ''' <summary>
        ''' Hidden from designer serialization; it returns the base collection unchanged.
        ''' </summary>
        <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
        Public Shadows ReadOnly Property Tables() As DataTableCollection
            Get
                Return MyBase.Tables
            End Get
        End Property

        <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
        Public Shadows ReadOnly Property Relations() As DataRelationCollection
            Get
                Return MyBase.Relations
            End Get
        End Property

        ''' <summary>
        ''' Builds the same schema as the parameterless constructor, but without attaching the
        ''' removal handlers.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThrough()>
        Protected Overrides Sub InitializeDerivedDataSet()
            BeginInit()
            InitClass()
            EndInit()
        End Sub

        <System.Diagnostics.DebuggerStepThrough()>
        Public Overrides Function Clone() As DataSet
            ' The base Clone copies the schema only. InitVars points the clone's field at its own
            ' table and that table's columns.
            Dim cln As clsDsPosLoyaltyCards = CType(MyBase.Clone, clsDsPosLoyaltyCards)
            cln.InitVars()
            cln.SchemaSerializationMode = Me.SchemaSerializationMode
            Return cln
        End Function

        <System.Diagnostics.DebuggerStepThrough()>
        Protected Overrides Function ShouldSerializeTables() As Boolean
            Return False
        End Function

        <System.Diagnostics.DebuggerStepThrough()>
        Protected Overrides Function ShouldSerializeRelations() As Boolean
            Return False
        End Function

        <System.Diagnostics.DebuggerStepThrough()>
        Protected Overrides Sub ReadXmlSerializable(ByVal reader As System.Xml.XmlReader)
            If Me.DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema Then
                Me.Reset()
                Dim ds As New DataSet
                ' The XML is read into a plain DataSet first, so its "PosLoyaltyCards" table can
                ' be wrapped in the typed table class before merging.
                ds.ReadXml(reader)
                If Not ds.Tables("PosLoyaltyCards") Is Nothing Then
                    Me.Tables.Add(New clsDbPosLoyaltyCards.clsDtPosLoyaltyCards(ds.Tables("PosLoyaltyCards")))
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
                ' Without an inline schema, the XML is read straight into the existing typed
                ' schema, and InitVars refreshes the cached fields afterwards.
                Me.ReadXml(reader)
                Me.InitVars()
            End If
        End Sub

        <System.Diagnostics.DebuggerStepThrough()>
        Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
            ' The schema is written into memory and parsed back to get an XmlSchema object.
            Dim stream As New System.IO.MemoryStream()
            Me.WriteXmlSchema(New System.Xml.XmlTextWriter(stream, Nothing))
            ' Rewinding is needed because writing leaves the position at the end, and the reader
            ' would otherwise see an empty stream.
            stream.Position = 0
            Return System.Xml.Schema.XmlSchema.Read(New System.Xml.XmlTextReader(stream), Nothing)
        End Function

        <System.Diagnostics.DebuggerStepThrough()>
        Friend Overloads Sub InitVars()
            Me.InitVars(True)
        End Sub

        <System.Diagnostics.DebuggerStepThrough()>
        Friend Overloads Sub InitVars(ByVal initTable As Boolean)
            Me.dtPosLoyaltyCards = CType(MyBase.Tables("PosLoyaltyCards"), clsDbPosLoyaltyCards.clsDtPosLoyaltyCards)
            If initTable Then
                If Not Me.dtPosLoyaltyCards Is Nothing Then
                    Me.dtPosLoyaltyCards.InitVars()
                End If
            End If
        End Sub

        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitClass()
            Me.DataSetName = "PosLoyaltyCards"
            Me.Prefix = ""
            Me.Namespace = "http://tempuri.org/PosLoyaltyCards.xsd"
            Me.EnforceConstraints = True
            Me.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
            Me.dtPosLoyaltyCards = New clsDbPosLoyaltyCards.clsDtPosLoyaltyCards
            Me.Tables.Add(Me.dtPosLoyaltyCards)
        End Sub

        <System.Diagnostics.DebuggerStepThrough()>
        Private Function ShouldSerializePosLoyaltyCards() As Boolean
            Return False
        End Function

        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
            If e.Action = System.ComponentModel.CollectionChangeAction.Remove Then
                Me.InitVars()
            End If
        End Sub

        <System.Diagnostics.DebuggerStepThrough()>
        Public Shared Function GetTypedDataSetSchema(ByVal xs As XmlSchemaSet) As XmlSchemaComplexType
            Dim ds As New clsDsPosLoyaltyCards()
            Dim type As New XmlSchemaComplexType()
            Dim sequence As New XmlSchemaSequence()
            Dim any As New XmlSchemaAny()
            any.Namespace = ds.Namespace
            sequence.Items.Add(any)
            type.Particle = sequence
            Dim dsSchema As XmlSchema = ds.GetSchemaSerializable
            ' Comparison is needed only when the set already holds schemas for this target
            ' namespace.
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As New System.IO.MemoryStream()
                Dim s2 As New System.IO.MemoryStream()
                Try
                    Dim schema As XmlSchema = Nothing
                    dsSchema.Write(s1)
                    Dim schemas As IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current, XmlSchema)
                        ' s2 is truncated and reused for each candidate schema, while s1 holds
                        ' this dataset's schema, written once.
                        s2.SetLength(0)
                        schema.Write(s2)
                        ' Byte comparison runs only for candidates of equal length; any other
                        ' length counts as different.
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0

                            ' Reads both streams in step and stops at the first unequal pair or at
                            ' the end of s1.
                            Do While ((s1.Position <> s1.Length) _
                                        AndAlso (s1.ReadByte = s2.ReadByte))

                            Loop
                            ' Reaching the end of s1 means the candidate is treated as identical,
                            ' so the type is returned without adding a duplicate schema.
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

            ' No matching schema was found, so this dataset's schema is registered before the type
            ' is returned.
            xs.Add(dsSchema)
            Return type
        End Function

        ''' <summary>
        ''' Handler signature taking the table class's typed event args, declared on the dataset
        ''' class.
        ''' </summary>
        Public Delegate Sub PosLoyaltyCardsRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbPosLoyaltyCards.clsDtPosLoyaltyCardsRowChangeEventArgs)
    End Class
