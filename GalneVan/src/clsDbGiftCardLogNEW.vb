' Defines a strongly typed ADO.NET table, row and event-argument class for gift card log entries,
' plus a DataSet that holds one such table named "GiftCardLog". Rows come from NewRow, which calls
' NewRowFromBuilder, and the row constructor keeps a reference to its owning table so each typed
' property can read through that table's cached column fields. Those column fields and the
' dataset's table field are filled by the InitVars methods, which must run again whenever the
' underlying columns or tables are replaced: after cloning, deserializing, reading XML, or
' removing a table. Nullable columns are read through properties that throw StrongTypingException
' on DBNull, so callers test the matching IsXxxNull method first.
Partial Public NotInheritable Class clsDbGiftCardLog
    Partial Public Class clsDtGiftCardLog
        Inherits TypedTableBase(Of clsDrGiftCardLog)

        ''' <summary>
        ''' Adds a row built elsewhere; DataRowCollection.Add throws if the row already belongs to
        ''' this or another table, so pass a row from NewGiftCardLogRow that has not been added yet.
        ''' </summary>
        Public Overloads Sub AddGiftCardLogRow(ByVal row As clsDrGiftCardLog)
            Rows.Add(row)
        End Sub

        Public Overloads Function AddGiftCardLogRow(ByVal GiftCardLogID As Guid, ByVal GiftCardID As Integer, ByVal TimestampUTC As Date, ByVal Operation As String, ByVal AmountAdded As Decimal, ByVal AmountDeducted As Decimal, ByVal NewBalance As Decimal, ByVal SiteName As String) As clsDrGiftCardLog
            ' NewRow goes through NewRowFromBuilder, so the result is already a clsDrGiftCardLog
            ' and this cast does not fail.
            Dim rowclsDrGiftCardLog As clsDrGiftCardLog = CType(NewRow, clsDrGiftCardLog)
            ' The array is positional and must match the column order InitClass adds; moving a
            ' column there without reordering this array would put values in the wrong columns.
            Dim columnValuesArray() As Object = New Object() {GiftCardLogID, GiftCardID, TimestampUTC, Operation, AmountAdded, AmountDeducted, NewBalance, SiteName}
            ' Every value is set through ItemArray, so AmountAdded, AmountDeducted and SiteName
            ' can never be DBNull through this overload; use NewGiftCardLogRow and the SetXxxNull
            ' methods to leave them empty.
            rowclsDrGiftCardLog.ItemArray = columnValuesArray
            Rows.Add(rowclsDrGiftCardLog)
            Return rowclsDrGiftCardLog
        End Function

        Public Overrides Function Clone() As DataTable
            ' The base Clone copies the schema into a new instance made by CreateInstance, which
            ' is why the cast to this type holds.
            Dim cln As clsDtGiftCardLog = CType(MyBase.Clone, clsDtGiftCardLog)
            ' Points the clone's column fields at the clone's own columns, so its typed accessors
            ' do not read through this table's columns.
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' DataTable calls this when it needs a new empty instance (Clone, Copy), which keeps
        ''' copies typed.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtGiftCardLog
        End Function

        ''' <summary>
        ''' Looks the columns up by name; DataColumnCollection returns Nothing for an unknown name,
        ''' so a table missing a column leaves that field Nothing and any accessor that uses it
        ''' fails.
        ''' </summary>
        Friend Sub InitVars()
            m_dcGiftCardLogID = MyBase.Columns.Item(FieldNameGiftCardLogID)
            m_dcGiftCardID = MyBase.Columns.Item(FieldNameGiftCardID)
            m_dcTimestampUTC = MyBase.Columns.Item(FieldNameTimestampUTC)
            m_dcOperation = MyBase.Columns.Item(FieldNameOperation)
            m_dcAmountAdded = MyBase.Columns.Item(FieldNameAmountAdded)
            m_dcAmountDeducted = MyBase.Columns.Item(FieldNameAmountDeducted)
            m_dcNewBalance = MyBase.Columns.Item(FieldNameNewBalance)
            m_dcSiteName = MyBase.Columns.Item(FieldNameSiteName)
        End Sub
        ''' <summary>
        ''' Builds the schema; the order of the Columns.Add calls fixes the ItemArray positions
        ''' relied on by AddGiftCardLogRow.
        ''' </summary>
        Private Sub InitClass()
            ' MappingType.Element writes each column as a child element when the table is
            ' serialized to XML.
            m_dcGiftCardLogID = New DataColumn(FieldNameGiftCardLogID, GetType(System.Guid), Nothing, System.Data.MappingType.Element)
            ' Required columns are GiftCardLogID, GiftCardID, TimestampUTC, Operation and
            ' NewBalance; adding a row with any of them unset raises a NoNullAllowedException.
            m_dcGiftCardLogID.AllowDBNull = False
            MyBase.Columns.Add(m_dcGiftCardLogID)
            m_dcGiftCardID = New DataColumn(FieldNameGiftCardID, GetType(System.Int32), Nothing, System.Data.MappingType.Element)
            m_dcGiftCardID.AllowDBNull = False
            MyBase.Columns.Add(m_dcGiftCardID)
            m_dcTimestampUTC = New DataColumn(FieldNameTimestampUTC, GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            m_dcTimestampUTC.AllowDBNull = False
            MyBase.Columns.Add(m_dcTimestampUTC)
            m_dcOperation = New DataColumn(FieldNameOperation, GetType(System.String), Nothing, System.Data.MappingType.Element)
            m_dcOperation.AllowDBNull = False
            MyBase.Columns.Add(m_dcOperation)
            m_dcAmountAdded = New DataColumn(FieldNameAmountAdded, GetType(System.Decimal), Nothing, System.Data.MappingType.Element)
            ' AmountAdded, AmountDeducted and SiteName may hold DBNull, so a log row can leave
            ' either amount empty.
            m_dcAmountAdded.AllowDBNull = True
            MyBase.Columns.Add(m_dcAmountAdded)
            m_dcAmountDeducted = New DataColumn(FieldNameAmountDeducted, GetType(System.Decimal), Nothing, System.Data.MappingType.Element)
            m_dcAmountDeducted.AllowDBNull = True
            MyBase.Columns.Add(m_dcAmountDeducted)
            m_dcNewBalance = New DataColumn(FieldNameNewBalance, GetType(System.Decimal), Nothing, System.Data.MappingType.Element)
            m_dcNewBalance.AllowDBNull = False
            MyBase.Columns.Add(m_dcNewBalance)
            m_dcSiteName = New DataColumn(FieldNameSiteName, GetType(System.String), Nothing, System.Data.MappingType.Element)
            m_dcSiteName.AllowDBNull = True
            MyBase.Columns.Add(m_dcSiteName)
        End Sub

        ''' <summary>
        ''' Returns a detached row that is not in Rows until passed to AddGiftCardLogRow.
        ''' </summary>
        Public Function NewGiftCardLogRow() As clsDrGiftCardLog
            Return CType(NewRow, clsDrGiftCardLog)
        End Function

        ''' <summary>
        ''' DataTable calls this for every row it creates, so each row in this table is a
        ''' clsDrGiftCardLog.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrGiftCardLog(builder)
        End Function

        ''' <summary>
        ''' Tells the base DataTable which row type to use when it creates typed row arrays.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrGiftCardLog)
        End Function

        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            ' The base call comes first, so plain DataTable.RowChanged handlers run before the
            ' typed event.
            MyBase.OnRowChanged(e)
            ' Checks the event's hidden backing delegate so no event-args object is built when
            ' nobody has subscribed.
            If (Not (Me.GiftCardLogRowChangedEvent) Is Nothing) Then
                ' The cast holds because NewRowFromBuilder makes all rows of this table.
                RaiseEvent GiftCardLogRowChanged(Me, New clsDtGiftCardLogRowChangeEventArgs(CType(e.Row, clsDrGiftCardLog), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            ' Runs before the change is applied, with the same base-then-typed order as
            ' OnRowChanged.
            MyBase.OnRowChanging(e)
            If (Not (Me.GiftCardLogRowChangingEvent) Is Nothing) Then
                RaiseEvent GiftCardLogRowChanging(Me, New clsDtGiftCardLogRowChangeEventArgs(CType(e.Row, clsDrGiftCardLog), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            ' Raised after a row is marked deleted, with the same base-then-typed order.
            MyBase.OnRowDeleted(e)
            If (Not (Me.GiftCardLogRowDeletedEvent) Is Nothing) Then
                RaiseEvent GiftCardLogRowDeleted(Me, New clsDtGiftCardLogRowChangeEventArgs(CType(e.Row, clsDrGiftCardLog), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            ' Raised before a row is marked deleted.
            MyBase.OnRowDeleting(e)
            If (Not (Me.GiftCardLogRowDeletingEvent) Is Nothing) Then
                RaiseEvent GiftCardLogRowDeleting(Me, New clsDtGiftCardLogRowChangeEventArgs(CType(e.Row, clsDrGiftCardLog), e.Action))
            End If
        End Sub

        Public Sub RemoveGiftCardLogRow(ByVal row As clsDrGiftCardLog)
            ' DataRowCollection.Remove drops the row outright instead of leaving it in the Deleted
            ' state, so a later adapter update sees no deletion for it; use Delete on the row to
            ' keep one.
            Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Handler signature for the four typed row events raised above.
        ''' </summary>
        Public Delegate Sub GiftCardLogRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtGiftCardLogRowChangeEventArgs)

    End Class

    ''' <summary>
    ''' Typed row; it is only built through NewRowFromBuilder, so it always belongs to a
    ''' clsDtGiftCardLog.
    ''' </summary>
    Public Class clsDrGiftCardLog
        Inherits DataRow

        ''' <summary>
        ''' The owning table, cached so each property can reach the column fields InitVars set.
        ''' </summary>
        Private m_dtGiftCardLog As clsDtGiftCardLog

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            ' Table is already set by the builder; the cast requires the owning table to be a
            ' clsDtGiftCardLog.
            Me.m_dtGiftCardLog = CType(Me.Table, clsDtGiftCardLog)
        End Sub

        Public Property GiftCardLogID() As System.Guid
            Get
                ' The indexer goes through the cached column object, so the column must have been
                ' bound by InitVars.
                Dim value As Object = Me(m_dtGiftCardLog.GiftCardLogIDColumn)
                If value Is Nothing Then
                    ' CType(Nothing, Guid) gives Guid.Empty; a DBNull value does not take this
                    ' branch and makes the cast below throw InvalidCastException.
                    Return CType(Nothing, System.Guid)
                Else
                    Return CType(value, System.Guid)
                End If
            End Get
            Set(ByVal value As System.Guid)
                Me(m_dtGiftCardLog.GiftCardLogIDColumn) = value
            End Set
        End Property

        Public Property GiftCardID() As System.Int32
            Get
                ' The column disallows DBNull, so on an added row this cast normally succeeds.
                Return CType(Me(m_dtGiftCardLog.GiftCardIDColumn), System.Int32)
            End Get
            Set(ByVal value As System.Int32)
                Me(m_dtGiftCardLog.GiftCardIDColumn) = value
            End Set
        End Property

        Public Property TimestampUTC() As System.DateTime
            Get
                ' The value is returned as stored; nothing here converts it to or from UTC, so
                ' callers supply UTC values themselves.
                Return CType(Me(m_dtGiftCardLog.TimestampUTCColumn), System.DateTime)
            End Get
            Set(ByVal value As System.DateTime)
                Me(m_dtGiftCardLog.TimestampUTCColumn) = value
            End Set
        End Property

        Public Property Operation() As System.String
            Get
                ' Operation is required, so this read has no DBNull wrapper.
                Return CType(Me(m_dtGiftCardLog.OperationColumn), System.String)
            End Get
            Set(ByVal value As System.String)
                Me(m_dtGiftCardLog.OperationColumn) = value
            End Set
        End Property

        Public Property AmountAdded() As System.Decimal
            Get
                Try
                    ' Casting DBNull to Decimal throws InvalidCastException, which is rethrown
                    ' below as StrongTypingException; call IsAmountAddedNull first.
                    Return CType(Me(m_dtGiftCardLog.AmountAddedColumn), System.Decimal)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'AmountAdded' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As System.Decimal)
                Me(m_dtGiftCardLog.AmountAddedColumn) = value
            End Set
        End Property

        Public Function IsAmountAddedNull() As Boolean
            ' True when the column holds DBNull, the only state in which the AmountAdded getter
            ' throws.
            Return Me.IsNull(m_dtGiftCardLog.AmountAddedColumn)
        End Function

        Public Sub SetAmountAddedNull()
            ' After this, IsAmountAddedNull returns True and the AmountAdded getter throws until a
            ' value is set again.
            Me(m_dtGiftCardLog.AmountAddedColumn) = System.Convert.DBNull
        End Sub

        Public Property AmountDeducted() As System.Decimal
            Get
                Try
                    ' Same DBNull rule as AmountAdded; test IsAmountDeductedNull before reading.
                    Return CType(Me(m_dtGiftCardLog.AmountDeductedColumn), System.Decimal)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'AmountDeducted' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As System.Decimal)
                Me(m_dtGiftCardLog.AmountDeductedColumn) = value
            End Set
        End Property

        Public Function IsAmountDeductedNull() As Boolean
            Return Me.IsNull(m_dtGiftCardLog.AmountDeductedColumn)
        End Function

        Public Sub SetAmountDeductedNull()
            Me(m_dtGiftCardLog.AmountDeductedColumn) = System.Convert.DBNull
        End Sub

        Public Property NewBalance() As System.Decimal
            Get
                ' No try block, since the column disallows DBNull; a null value here would surface
                ' as a plain InvalidCastException.
                Return CType(Me(m_dtGiftCardLog.NewBalanceColumn), System.Decimal)
            End Get
            Set(ByVal value As System.Decimal)
                Me(m_dtGiftCardLog.NewBalanceColumn) = value
            End Set
        End Property

        Public Property SiteName() As System.String
            Get
                Try
                    ' In VB, CType of DBNull to String throws InvalidCastException, so an empty
                    ' SiteName reaches the catch rather than returning Nothing.
                    Return CType(Me(m_dtGiftCardLog.SiteNameColumn), System.String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SiteName' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As System.String)
                Me(m_dtGiftCardLog.SiteNameColumn) = value
            End Set
        End Property

        Public Function IsSiteNameNull() As Boolean
            ' Call before reading SiteName to avoid the StrongTypingException.
            Return Me.IsNull(m_dtGiftCardLog.SiteNameColumn)
        End Function

        Public Sub SetSiteNameNull()
            ' Stores DBNull rather than Nothing, which is what IsSiteNameNull tests for.
            Me(m_dtGiftCardLog.SiteNameColumn) = System.Convert.DBNull
        End Sub

    End Class

    ''' <summary>
    ''' Carries the affected typed row and the DataRowAction to handlers of the typed row events.
    ''' </summary>
    Public Class clsDtGiftCardLogRowChangeEventArgs
        Inherits EventArgs

        Private eventRow As clsDrGiftCardLog
        Private eventAction As DataRowAction

        ''' <summary>
        ''' Stores both values unchanged; they are exposed read-only below.
        ''' </summary>
        Public Sub New(ByVal row As clsDrGiftCardLog, ByVal action As DataRowAction)

            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrGiftCardLog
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
''' DataSet wrapper whose schema holds the single typed GiftCardLog table.
''' </summary>
Public Class clsDsGiftCardLog
    Inherits DataSet

    ''' <summary>
    ''' Cached typed table; InitVars refreshes it and sets it to Nothing once the "GiftCardLog"
    ''' table is gone from Tables.
    ''' </summary>
    Private dtGiftCardLog As clsDbGiftCardLog.clsDtGiftCardLog

    ''' <summary>
    ''' Defaults to IncludeSchema, so serialized data carries its schema unless a caller changes
    ''' this.
    ''' </summary>
    Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Sub New()
        MyBase.New()
        ' BeginInit and EndInit bracket the schema build so the DataSet treats it as one
        ' initialization.
        Me.BeginInit()
        Me.InitClass()
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = New System.ComponentModel.CollectionChangeEventHandler(AddressOf Me.SchemaChanged)
        ' Handlers are attached after InitClass has added the table; SchemaChanged only reacts to
        ' removals.
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' The False argument tells the base not to build the schema itself; the branches below
        ' build it.
        MyBase.New(info, context, False)
        ' For binary serialization the base has already restored tables and rows, so only the
        ' table reference is picked up, without rebinding columns.
        If Me.IsBinarySerialized(info, context) = True Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = New System.ComponentModel.CollectionChangeEventHandler(AddressOf Me.SchemaChanged)
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' The schema arrives as an XML string under the "XmlSchema" key.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)), String)
        If Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema Then
            Dim ds As DataSet = New DataSet()
            ' Reads the schema into a plain DataSet first so its "GiftCardLog" table can be
            ' replaced by the typed one.
            ds.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("GiftCardLog")) Is Nothing) Then
                ' Wraps the plain table in the typed table class so typed accessors and events
                ' work.
                MyBase.Tables.Add(New clsDbGiftCardLog.clsDtGiftCardLog(ds.Tables("GiftCardLog")))
            End If
            ' Copies dataset-level settings from the read schema so they match the serialized
            ' dataset.
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' Merge with preserveChanges False and MissingSchemaAction.Add brings over any tables
            ' or columns in the schema that are not yet here.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            ' Rebinds the table and its column fields after the merge.
            Me.InitVars()
        Else
            ' With ExcludeSchema the serialized schema is read straight into this dataset.
            Me.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
        End If
        ' Rows are loaded only now, after the schema is in place, so they have columns to fill.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = New System.ComponentModel.CollectionChangeEventHandler(AddressOf Me.SchemaChanged)
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property GiftCardLog() As clsDbGiftCardLog.clsDtGiftCardLog
        Get
            ' May be Nothing after the table has been removed from Tables.
            Return Me.dtGiftCardLog
        End Get
    End Property

    <System.ComponentModel.Browsable(True), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
        Get
            ' Kept in a private field so Clone can carry it over explicitly.
            Return Me._schemaSerializationMode
        End Get
        Set(ByVal value As System.Data.SchemaSerializationMode)
            Me._schemaSerializationMode = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Tables() As System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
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

    ''' <summary>
    ''' Handler signature for typed row events, matching the table's own delegate.
    ''' </summary>
    Public Delegate Sub GiftCardLogRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbGiftCardLog.clsDtGiftCardLogRowChangeEventArgs)

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Overrides Function Clone() As System.Data.DataSet
        ' The base Clone copies the schema; InitVars then rebinds the clone's table and column
        ' fields to its own objects.
        Dim cln As clsDsGiftCardLog = CType(MyBase.Clone, clsDsGiftCardLog)
        cln.InitVars()
        ' The mode is held in this class's private field, so it is copied here rather than by the
        ' base.
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        ' Returning False keeps the designer from serializing the Tables collection separately
        ' from the schema.
        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As System.Xml.XmlReader)
        ' Chooses between rebuilding the schema from the reader and reading into the existing
        ' schema.
        If Me.DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema Then
            ' Reset clears current tables and relations so the typed table can be added again from
            ' the incoming data.
            Me.Reset()
            Dim ds As DataSet = New DataSet()
            ' Loads both the inline schema and the rows into a plain DataSet.
            ds.ReadXml(reader)
            If (Not (ds.Tables("GiftCardLog")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbGiftCardLog.clsDtGiftCardLog(ds.Tables("GiftCardLog")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' The merge copies the rows read above into the typed table.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            ' The existing typed schema receives the data directly; InitVars then refreshes the
            ' cached references.
            Me.ReadXml(reader)
            Me.InitVars()
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
        ' Writes this dataset's schema into memory so it can be parsed back as an XmlSchema
        ' object.
        Me.WriteXmlSchema(New System.Xml.XmlTextWriter(stream, Nothing))
        ' Writing leaves the stream at its end, so it is rewound before reading.
        stream.Position = 0
        Return System.Xml.Schema.XmlSchema.Read(New System.Xml.XmlTextReader(stream), Nothing)
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Friend Overloads Sub InitVars()
        ' Default form: refreshes the table reference and also rebinds its column fields.
        Me.InitVars(True)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        ' Looks up the table by name; absent gives Nothing, and a table of that name that is not a
        ' clsDtGiftCardLog makes the cast throw InvalidCastException.
        Me.dtGiftCardLog = CType(MyBase.Tables("GiftCardLog"), clsDbGiftCardLog.clsDtGiftCardLog)
        If initTable = True Then
            ' Skipped when the table is missing, leaving dtGiftCardLog as Nothing.
            If (Not (Me.dtGiftCardLog) Is Nothing) Then Me.dtGiftCardLog.InitVars()
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitClass()
        ' Sets dataset name, namespace and constraint enforcement before adding the single typed
        ' table.
        Me.DataSetName = "GiftCardLog"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/GiftCardLog.xsd"
        Me.EnforceConstraints = True
        Me.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        Me.dtGiftCardLog = New clsDbGiftCardLog.clsDtGiftCardLog()
        MyBase.Tables.Add(Me.dtGiftCardLog)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Function ShouldSerializeGiftCardLog() As Boolean
        ' Returning False keeps the designer from serializing the GiftCardLog property on its own.
        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        ' Only removals matter: they can drop the GiftCardLog table, so the cached reference has
        ' to be cleared.
        If e.Action = System.ComponentModel.CollectionChangeAction.Remove Then
            Me.InitVars()
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
        Dim ds As clsDsGiftCardLog = New clsDsGiftCardLog()
        Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence()
        Dim any As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        ' When the namespace is already present, the set may already hold this exact schema;
        ' comparing serialized bytes avoids adding it twice.
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim s2 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Try
                Dim schema As System.Xml.Schema.XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator()
                Do While schemas.MoveNext()
                    schema = CType(schemas.Current, System.Xml.Schema.XmlSchema)
                    ' Clears s2 for each candidate schema, since the same stream is reused.
                    s2.SetLength(0)
                    schema.Write(s2)
                    ' Equal lengths act as a cheap filter before the byte-by-byte check.
                    If s1.Length = s2.Length Then
                        s1.Position = 0
                        s2.Position = 0

                        ' Stops at the first differing byte; for two identical 500-byte schemas it
                        ' runs to Position 500, while a mismatch at byte 10 stops at Position 11.
                        Do While s1.Position <> s1.Length _
                                    AndAlso s1.ReadByte() = s2.ReadByte()


                        Loop
                        ' Reaching the end means every byte matched, so the schema is already in
                        ' the set and nothing is added.
                        If s1.Position = s1.Length Then
                            Return type
                        End If
                    End If

                Loop
            Finally
                ' Closes both streams whether or not a match was found or an exception occurred.
                If s1 IsNot Nothing Then s1.Close()
                If s2 IsNot Nothing Then s2.Close()
            End Try
        End If
        ' Reached when no identical schema was found, so this one is added to the set.
        xs.Add(dsSchema)
        Return type
    End Function

End Class
