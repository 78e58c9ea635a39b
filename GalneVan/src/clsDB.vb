' Defines an in-memory typed table for loyalty card log entries, plus a dataset that hosts it, on
' top of ADO.NET DataTable and DataSet. The table builds eight typed columns and keeps references
' to them in fields. Its rows are created as the typed row class, whose properties read and write
' those columns and turn DBNull reads on nullable columns into StrongTypingException. The base
' table's row change and delete notifications are re-raised as typed events that carry the typed
' row. The dataset holds the table under the name "PosLoyaltyCardLogs" and rebinds its table and
' column fields after cloning, deserialization, XML reads and table removal. It also supplies its
' XML schema for typed-dataset schema export.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports Valtatia.Logging
Imports System.Runtime.InteropServices

Partial Public NotInheritable Class clsDbPosLoyaltyCardLogs

    Partial Public Class clsDtPosLoyaltyCardLogs
        Inherits System.Data.TypedTableBase(Of clsDrPosLoyaltyCardLogs)


        ''' <summary>
        ''' The column fields are set by InitClass when the columns are created and reset by
        ''' InitVars after Clone. The row accessors read through them, so they must refer to this
        ''' table's own DataColumn objects, not another table's.
        ''' </summary>
        Private m_dcCardLogID As DataColumn


        Private m_dcCardID As DataColumn


        Private m_dcCardLogTimestamp As DataColumn


        ''' <summary>
        ''' SaleID, like the four earned and redeemed amount columns below, allows DBNull. A row can
        ''' therefore be stored with any of these five values absent.
        ''' </summary>
        Private m_dcSaleID As DataColumn


        Private m_dcCardLogDollarsEarned As DataColumn


        Private m_dcCardLogPointsEarned As DataColumn


        Private m_dcCardLogDollarsRedeemed As DataColumn


        Private m_dcCardLogPointsRedeemed As DataColumn

        ''' <summary>
        ''' Each typed event is raised by the matching OnRow... override, after the base class has
        ''' raised its own untyped event.
        ''' </summary>
        Public Event PosLoyaltyCardLogsRowChanging As PosLoyaltyCardLogsRowChangeEventHandler

        Public Event PosLoyaltyCardLogsRowChanged As PosLoyaltyCardLogsRowChangeEventHandler

        Public Event PosLoyaltyCardLogsRowDeleting As PosLoyaltyCardLogsRowChangeEventHandler

        Public Event PosLoyaltyCardLogsRowDeleted As PosLoyaltyCardLogsRowChangeEventHandler
        ''' <summary>
        ''' Adds a row built elsewhere, normally one from NewPosLoyaltyCardLogsRow. Rows.Add throws
        ''' if the row already belongs to this or another table.
        ''' </summary>
        Public Overloads Sub AddPosLoyaltyCardLogsRow(ByVal row As clsDrPosLoyaltyCardLogs)
            Me.Rows.Add(row)
        End Sub
        ''' <summary>
        ''' Every parameter is a value type, so this overload can only store non-null values in the
        ''' nullable columns. To leave SaleID or an amount empty, call the matching SetXxxNull on
        ''' the returned row afterwards.
        ''' </summary>
        Public Overloads Function AddPosLoyaltyCardLogsRow(ByVal CardLogID As System.Guid, ByVal CardID As System.Guid, ByVal CardLogTimestamp As Date, ByVal SaleID As Long, ByVal CardLogDollarsEarned As Decimal, ByVal CardLogPointsEarned As Long, ByVal CardLogDollarsRedeemed As Decimal, ByVal CardLogPointsRedeemed As Long) As clsDrPosLoyaltyCardLogs
            Dim rowPosLoyaltyCardLogsRow As clsDrPosLoyaltyCardLogs = CType(Me.NewRow, clsDrPosLoyaltyCardLogs)
            ' ItemArray assigns values by position, so this array must follow the column order of
            ' InitClass. For example, SaleID is the fourth entry because it is the fourth column
            ' added; swapping two entries of the same type would silently store values in the
            ' wrong columns.
            Dim columnValuesArray() As Object = New Object() {CardLogID, CardID, CardLogTimestamp, SaleID, CardLogDollarsEarned, CardLogPointsEarned, CardLogDollarsRedeemed, CardLogPointsRedeemed}
            rowPosLoyaltyCardLogsRow.ItemArray = columnValuesArray
            ' Adding the row runs the table's constraint checks and raises the RowChanging and
            ' RowChanged events. CardLogID and CardID are always supplied here, so their non-null
            ' rule holds.
            Me.Rows.Add(rowPosLoyaltyCardLogsRow)
            Return rowPosLoyaltyCardLogsRow
        End Function

        ''' <summary>
        ''' MyBase.Clone copies the schema into a fresh instance created through CreateInstance.
        ''' </summary>
        Public Overrides Function Clone() As System.Data.DataTable
            Dim cln As clsDtPosLoyaltyCardLogs = CType(MyBase.Clone, clsDtPosLoyaltyCardLogs)
            ' The clone's column fields must be rebound to its own columns. Without this they
            ' would stay as set by InitClass, or empty, and accessors on the clone's rows could
            ' point at the wrong columns.
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Lets base-class operations that build a new table, such as Clone, produce this typed
        ''' class instead of a plain DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As System.Data.DataTable
            Return New clsDtPosLoyaltyCardLogs()
        End Function

        ''' <summary>
        ''' Looks up each column by name in the existing Columns collection rather than creating it.
        ''' A name that is not present leaves the matching field as Nothing.
        ''' </summary>
        Friend Sub InitVars()
            Me.m_dcCardLogID = MyBase.Columns(clsDbPosLoyaltyCardLogs.FieldNameCardLogID)
            Me.m_dcCardID = MyBase.Columns(clsDbPosLoyaltyCardLogs.FieldNameCardID)
            Me.m_dcCardLogTimestamp = MyBase.Columns(clsDbPosLoyaltyCardLogs.FieldNameCardLogTimestamp)
            Me.m_dcSaleID = MyBase.Columns(clsDbPosLoyaltyCardLogs.FieldNameSaleID)
            Me.m_dcCardLogDollarsEarned = MyBase.Columns(clsDbPosLoyaltyCardLogs.FieldNameCardLogDollarsEarned)
            Me.m_dcCardLogPointsEarned = MyBase.Columns(clsDbPosLoyaltyCardLogs.FieldNameCardLogPointsEarned)
            Me.m_dcCardLogDollarsRedeemed = MyBase.Columns(clsDbPosLoyaltyCardLogs.FieldNameCardLogDollarsRedeemed)
            Me.m_dcCardLogPointsRedeemed = MyBase.Columns(clsDbPosLoyaltyCardLogs.FieldNameCardLogPointsRedeemed)

        End Sub

        ''' <summary>
        ''' Creates the eight columns in a fixed order: CardLogID, CardID, CardLogTimestamp, SaleID,
        ''' DollarsEarned, PointsEarned, DollarsRedeemed, PointsRedeemed. AddPosLoyaltyCardLogsRow
        ''' depends on that order.
        ''' </summary>
        Private Sub InitClass()
            Me.m_dcCardLogID = New DataColumn(clsDbPosLoyaltyCardLogs.FieldNameCardLogID, GetType(System.Guid), Nothing, System.Data.MappingType.Element)
            ' CardLogID, CardID and CardLogTimestamp reject DBNull. For that reason their row
            ' properties have no IsNull or SetNull helpers.
            Me.m_dcCardLogID.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcCardLogID)
            Me.m_dcCardID = New DataColumn(clsDbPosLoyaltyCardLogs.FieldNameCardID, GetType(System.Guid), Nothing, System.Data.MappingType.Element)
            Me.m_dcCardID.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcCardID)
            Me.m_dcCardLogTimestamp = New DataColumn(clsDbPosLoyaltyCardLogs.FieldNameCardLogTimestamp, GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            Me.m_dcCardLogTimestamp.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcCardLogTimestamp)
            Me.m_dcSaleID = New DataColumn(clsDbPosLoyaltyCardLogs.FieldNameSaleID, GetType(System.Int64), Nothing, System.Data.MappingType.Element)
            Me.m_dcSaleID.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcSaleID)
            Me.m_dcCardLogDollarsEarned = New DataColumn(clsDbPosLoyaltyCardLogs.FieldNameCardLogDollarsEarned, GetType(System.Decimal), Nothing, System.Data.MappingType.Element)
            Me.m_dcCardLogDollarsEarned.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcCardLogDollarsEarned)
            Me.m_dcCardLogPointsEarned = New DataColumn(clsDbPosLoyaltyCardLogs.FieldNameCardLogPointsEarned, GetType(System.Int64), Nothing, System.Data.MappingType.Element)
            Me.m_dcCardLogPointsEarned.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcCardLogPointsEarned)
            Me.m_dcCardLogDollarsRedeemed = New DataColumn(clsDbPosLoyaltyCardLogs.FieldNameCardLogDollarsRedeemed, GetType(System.Decimal), Nothing, System.Data.MappingType.Element)
            Me.m_dcCardLogDollarsRedeemed.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcCardLogDollarsRedeemed)
            Me.m_dcCardLogPointsRedeemed = New DataColumn(clsDbPosLoyaltyCardLogs.FieldNameCardLogPointsRedeemed, GetType(System.Int64), Nothing, System.Data.MappingType.Element)
            Me.m_dcCardLogPointsRedeemed.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcCardLogPointsRedeemed)
        End Sub
        ''' <summary>
        ''' The base NewRow goes through NewRowFromBuilder, so this cast always succeeds. The row is
        ''' detached until it is passed to AddPosLoyaltyCardLogsRow.
        ''' </summary>
        Public Function NewPosLoyaltyCardLogsRow() As clsDrPosLoyaltyCardLogs
            Return CType(Me.NewRow, clsDrPosLoyaltyCardLogs)
        End Function

        ''' <summary>
        ''' Every row this table creates is a clsDrPosLoyaltyCardLogs. The casts in the event
        ''' overrides and in NewPosLoyaltyCardLogsRow rely on this.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As System.Data.DataRowBuilder) As System.Data.DataRow
            Return New clsDrPosLoyaltyCardLogs(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrPosLoyaltyCardLogs)
        End Function

        ''' <summary>
        ''' Calls the base first, so handlers of the untyped RowChanged event run before the typed
        ''' PosLoyaltyCardLogsRowChanged handlers.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent PosLoyaltyCardLogsRowChanged(Me, New clsDtPosLoyaltyCardLogsRowChangeEventArgs(CType(e.Row, clsDrPosLoyaltyCardLogs), e.Action))
        End Sub

        ''' <summary>
        ''' RowChanging fires before the change is committed. An exception thrown by a handler of
        ''' either event stops the change.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent PosLoyaltyCardLogsRowChanging(Me, New clsDtPosLoyaltyCardLogsRowChangeEventArgs(CType(e.Row, clsDrPosLoyaltyCardLogs), e.Action))
        End Sub

        ''' <summary>
        ''' By the time RowDeleted fires, the row is in the Deleted state. Reading its current
        ''' values through the typed properties then throws, so handlers should use e.Row only for
        ''' identity or for original-version lookups.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent PosLoyaltyCardLogsRowDeleted(Me, New clsDtPosLoyaltyCardLogsRowChangeEventArgs(CType(e.Row, clsDrPosLoyaltyCardLogs), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent PosLoyaltyCardLogsRowDeleting(Me, New clsDtPosLoyaltyCardLogsRowChangeEventArgs(CType(e.Row, clsDrPosLoyaltyCardLogs), e.Action))
        End Sub

        ''' <summary>
        ''' Rows.Remove deletes the row and accepts the deletion at once. The row leaves the
        ''' collection and no pending delete remains for an adapter to send to the database.
        ''' </summary>
        Public Sub RemovePosLoyaltyCardLogsRow(ByVal row As clsDrPosLoyaltyCardLogs)
            Me.Rows.Remove(row)
        End Sub

        Public Delegate Sub PosLoyaltyCardLogsRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPosLoyaltyCardLogsRowChangeEventArgs)

    End Class
    ''' <summary>
    ''' Typed row whose properties map each column to a .NET type through the column fields of its
    ''' owning table.
    ''' </summary>
    Public Class clsDrPosLoyaltyCardLogs
        Inherits System.Data.DataRow


        Private m_dtPosLoyaltyCardLogs As clsDtPosLoyaltyCardLogs

        Friend Sub New(ByVal rb As System.Data.DataRowBuilder)
            MyBase.New(rb)
            ' Caches the owning table as its typed class so each accessor can reach the typed
            ' column references. The builder always comes from a clsDtPosLoyaltyCardLogs.
            Me.m_dtPosLoyaltyCardLogs = CType(Me.Table, clsDtPosLoyaltyCardLogs)

        End Sub

        ''' <summary>
        ''' Reads CardLogID from the CardLogID column and returns it as a Guid; the column does not
        ''' allow DBNull.
        ''' </summary>
        Public Property CardLogID() As System.Guid
            Get
                Dim value As Object = MyBase.Item(Me.m_dtPosLoyaltyCardLogs.CardLogIDColumn)
                If (value Is Nothing) Then
                    Return Nothing
                Else
                    Return CType(value, System.Guid)
                End If
            End Get
            Set(ByVal value As System.Guid)
                MyBase.Item(Me.m_dtPosLoyaltyCardLogs.CardLogIDColumn) = value
            End Set
        End Property

        Public Property CardID() As System.Guid
            Get
                Dim value As Object = MyBase.Item(Me.m_dtPosLoyaltyCardLogs.CardIDColumn)
                If (value Is Nothing) Then
                    Return Nothing
                Else
                    Return CType(value, System.Guid)
                End If
            End Get
            Set(ByVal value As System.Guid)
                MyBase.Item(Me.m_dtPosLoyaltyCardLogs.CardIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' There is no Try here because the column rejects DBNull, so a stored value always
        ''' converts to Date.
        ''' </summary>
        Public Property CardLogTimestamp() As Date
            Get
                Return CType(MyBase.Item(Me.m_dtPosLoyaltyCardLogs.CardLogTimestampColumn), Date)
            End Get
            Set(ByVal value As Date)
                MyBase.Item(Me.m_dtPosLoyaltyCardLogs.CardLogTimestampColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' For nullable columns, casting a DBNull value raises InvalidCastException, which is
        ''' rethrown as StrongTypingException. Callers should check IsSaleIDNull before reading. For
        ''' example, after SetSaleIDNull, IsSaleIDNull returns True and reading SaleID throws.
        ''' </summary>
        Public Property SaleID() As Long
            Get
                Try
                    Return CType(MyBase.Item(Me.m_dtPosLoyaltyCardLogs.SaleIDColumn), Long)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'SaleID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Long)
                ' Assigning any Long, including 0, stores a real value. Only SetSaleIDNull makes
                ' the column null again.
                MyBase.Item(Me.m_dtPosLoyaltyCardLogs.SaleIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Uses the base IsNull on the cached column, which is true when the current value is
        ''' DBNull.
        ''' </summary>
        Public Function IsSaleIDNull() As Boolean
            Return Me.IsNull(Me.m_dtPosLoyaltyCardLogs.SaleIDColumn)
        End Function

        ''' <summary>
        ''' Stores DBNull; the column's AllowDBNull = True setting from InitClass is what permits
        ''' this.
        ''' </summary>
        Public Sub SetSaleIDNull()
            MyBase.Item(Me.m_dtPosLoyaltyCardLogs.SaleIDColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Follows the same null pattern as SaleID: check IsCardLogDollarsEarnedNull first, because
        ''' a DBNull value throws StrongTypingException here.
        ''' </summary>
        Public Property CardLogDollarsEarned() As Decimal
            Get
                Try
                    Return CType(MyBase.Item(Me.m_dtPosLoyaltyCardLogs.CardLogDollarsEarnedColumn), Decimal)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'CardLogDollarsEarned' in table 'dtDataTable' is DBN" & _
                            "ull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                MyBase.Item(Me.m_dtPosLoyaltyCardLogs.CardLogDollarsEarnedColumn) = value
            End Set
        End Property

        Public Function IsCardLogDollarsEarnedNull() As Boolean
            Return Me.IsNull(Me.m_dtPosLoyaltyCardLogs.CardLogDollarsEarnedColumn)
        End Function

        Public Sub SetCardLogDollarsEarnedNull()
            MyBase.Item(Me.m_dtPosLoyaltyCardLogs.CardLogDollarsEarnedColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Points are stored as Int64, and DBNull is kept distinct from zero. Use
        ''' IsCardLogPointsEarnedNull to tell an absent value from 0.
        ''' </summary>
        Public Property CardLogPointsEarned() As Long
            Get
                Try
                    Return CType(MyBase.Item(Me.m_dtPosLoyaltyCardLogs.CardLogPointsEarnedColumn), Long)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'CardLogPointsEarned' in table 'dtDataTable' is DBNull" & _
                            ".", e)
                End Try
            End Get
            Set(ByVal value As Long)
                MyBase.Item(Me.m_dtPosLoyaltyCardLogs.CardLogPointsEarnedColumn) = value
            End Set
        End Property

        Public Function IsCardLogPointsEarnedNull() As Boolean
            Return Me.IsNull(Me.m_dtPosLoyaltyCardLogs.CardLogPointsEarnedColumn)
        End Function

        Public Sub SetCardLogPointsEarnedNull()
            MyBase.Item(Me.m_dtPosLoyaltyCardLogs.CardLogPointsEarnedColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Follows the same null pattern as the earned amounts; SetCardLogDollarsRedeemedNull
        ''' clears the value back to DBNull.
        ''' </summary>
        Public Property CardLogDollarsRedeemed() As Decimal
            Get
                Try
                    Return CType(MyBase.Item(Me.m_dtPosLoyaltyCardLogs.CardLogDollarsRedeemedColumn), Decimal)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'CardLogDollarsRedeemed' in table 'dtDataTable' is DBN" & _
                            "ull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                MyBase.Item(Me.m_dtPosLoyaltyCardLogs.CardLogDollarsRedeemedColumn) = value
            End Set
        End Property

        Public Function IsCardLogDollarsRedeemedNull() As Boolean
            Return Me.IsNull(Me.m_dtPosLoyaltyCardLogs.CardLogDollarsRedeemedColumn)
        End Function

        Public Sub SetCardLogDollarsRedeemedNull()
            MyBase.Item(Me.m_dtPosLoyaltyCardLogs.CardLogDollarsRedeemedColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Follows the same null pattern; use IsCardLogPointsRedeemedNull and
        ''' SetCardLogPointsRedeemedNull to test and clear it.
        ''' </summary>
        Public Property CardLogPointsRedeemed() As Long
            Get
                Try
                    Return CType(MyBase.Item(Me.m_dtPosLoyaltyCardLogs.CardLogPointsRedeemedColumn), Long)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'CardLogPointsRedeemed' in table 'dtDataTable' is DBNu" & _
                            "ll.", e)
                End Try
            End Get
            Set(ByVal value As Long)
                MyBase.Item(Me.m_dtPosLoyaltyCardLogs.CardLogPointsRedeemedColumn) = value
            End Set
        End Property

        Public Function IsCardLogPointsRedeemedNull() As Boolean
            Return Me.IsNull(Me.m_dtPosLoyaltyCardLogs.CardLogPointsRedeemedColumn)
        End Function

        Public Sub SetCardLogPointsRedeemedNull()
            MyBase.Item(Me.m_dtPosLoyaltyCardLogs.CardLogPointsRedeemedColumn) = System.Convert.DBNull
        End Sub
    End Class
    ''' <summary>
    ''' Carries the typed row and the DataRowAction from the base event, so handlers of the typed
    ''' events need no cast.
    ''' </summary>
    Public Class clsDtPosLoyaltyCardLogsRowChangeEventArgs
        Inherits System.EventArgs


        Private eventRow As clsDrPosLoyaltyCardLogs

        Private eventAction As System.Data.DataRowAction

        Public Sub New(ByVal row As clsDrPosLoyaltyCardLogs, ByVal action As System.Data.DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrPosLoyaltyCardLogs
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
''' <summary>
''' Dataset that owns one clsDtPosLoyaltyCardLogs under the table name "PosLoyaltyCardLogs" and
''' keeps a field pointing at it.
''' </summary>
Public Class clsDsPosLoyaltyCardLogs
    Inherits System.Data.DataSet

    ''' <summary>
    ''' Re-resolved by InitVars by table name. It is Nothing whenever no table with that name is
    ''' present, for example after the table has been removed.
    ''' </summary>
    Private dtPosLoyaltyCardLogs As clsDbPosLoyaltyCardLogs.clsDtPosLoyaltyCardLogs

    Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Sub New()
        MyBase.New()
        Me.BeginInit()
        Me.InitClass()
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        ' One shared handler watches both collections. SchemaChanged only acts on Remove actions.
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context, False)
        ' In the binary case the base has already restored tables. Only the table field is bound
        ' here, and InitVars(False) skips rebinding the column fields.
        If (Me.IsBinarySerialized(info, context) = True) Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' The schema arrives as an XML string stored under the key "XmlSchema".
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)), String)
        ' With IncludeSchema, the schema is read into a plain DataSet, the known table is wrapped
        ' in the typed class, and the dataset-level settings are copied over. Any other tables
        ' come in through the Merge.
        If (Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As System.Data.DataSet = New System.Data.DataSet()
            ds.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("PosLoyaltyCardLogs")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbPosLoyaltyCardLogs.clsDtPosLoyaltyCardLogs(ds.Tables("PosLoyaltyCardLogs")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' MissingSchemaAction.Add brings in any tables or columns from the plain DataSet that
            ' are not already present. The typed table added above is kept rather than replaced.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            ' In the other mode the serialized schema is applied directly to this dataset.
            Me.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
        End If
        ' The row data is loaded only after the schema exists, so the values fill the typed
        ' columns.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    ''' <summary>
    ''' Hidden from the property browser. Exposes the cached typed table, which can be Nothing if
    ''' the table was removed.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property PosLoyaltyCardLogs() As clsDbPosLoyaltyCardLogs.clsDtPosLoyaltyCardLogs
        Get
            Return Me.dtPosLoyaltyCardLogs
        End Get
    End Property

    <System.ComponentModel.Browsable(True), _
     System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
        Get
            ' Starts as IncludeSchema from the field initializer, and InitClass sets the same
            ' value again.
            Return Me._schemaSerializationMode
        End Get
        Set(ByVal value As System.Data.SchemaSerializationMode)
            Me._schemaSerializationMode = value
        End Set
    End Property

    ''' <summary>
    ''' Shadowed only to change designer attributes. It returns the base collection unchanged.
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
        Dim cln As clsDsPosLoyaltyCardLogs = CType(MyBase.Clone, clsDsPosLoyaltyCardLogs)
        ' The clone's table and column fields are rebound to its own objects; otherwise they would
        ' refer to this dataset's table.
        cln.InitVars()
        ' Copied explicitly so that the clone serializes its schema in the same way as the source.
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
        If (Me.DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            ' Reset clears existing tables and data first, so the typed table is rebuilt only from
            ' what the reader supplies.
            Me.Reset()
            Dim ds As System.Data.DataSet = New System.Data.DataSet()
            ' The reader is consumed into a plain DataSet and then merged in, following the same
            ' steps as the serialization constructor's IncludeSchema path.
            ds.ReadXml(reader)
            If (Not (ds.Tables("PosLoyaltyCardLogs")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbPosLoyaltyCardLogs.clsDtPosLoyaltyCardLogs(ds.Tables("PosLoyaltyCardLogs")))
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
            ' Without an embedded schema, the XML is read straight into the existing typed schema,
            ' and then the fields are rebound.
            Me.ReadXml(reader)
            Me.InitVars()
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
        Me.WriteXmlSchema(New System.Xml.XmlTextWriter(stream, Nothing))
        ' The stream is rewound after writing; without this, XmlSchema.Read would start at the end
        ' and find no content.
        stream.Position = 0
        Return System.Xml.Schema.XmlSchema.Read(New System.Xml.XmlTextReader(stream), Nothing)
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Friend Sub InitVars()
        Me.InitVars(True)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Friend Sub InitVars(ByVal initTable As Boolean)
        ' Finds the table by name and casts it. A table that exists under this name but is not the
        ' typed class would make this cast throw.
        Me.dtPosLoyaltyCardLogs = CType(MyBase.Tables("PosLoyaltyCardLogs"), clsDbPosLoyaltyCardLogs.clsDtPosLoyaltyCardLogs)
        If (initTable = True) Then
            If (Not (Me.dtPosLoyaltyCardLogs) Is Nothing) Then
                ' The column fields are rebound only when the table is present, so a missing table
                ' leaves the field as Nothing without throwing.
                Me.dtPosLoyaltyCardLogs.InitVars()
            End If
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitClass()
        Me.DataSetName = "PosLoyaltyCardLogs"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/PosLoyaltyCardLogs.xsd"
        Me.EnforceConstraints = True
        Me.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        Me.dtPosLoyaltyCardLogs = New clsDbPosLoyaltyCardLogs.clsDtPosLoyaltyCardLogs()
        MyBase.Tables.Add(Me.dtPosLoyaltyCardLogs)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Function ShouldSerializePosLoyaltyCardLogs() As Boolean
        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
        Dim ds As clsDsPosLoyaltyCardLogs = New clsDsPosLoyaltyCardLogs()
        Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence()
        Dim any As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        ' When xs already has schemas for the same target namespace, each one is serialized and
        ' compared byte for byte with this dataset's schema.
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
                    ' Comparing lengths first skips the byte scan for any schema whose serialized
                    ' size differs.
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0

                        ' The loop stops at the first unequal byte pair or at the end of s1.
                        ' Reaching the end is taken as a match, and the type is returned without
                        ' adding a duplicate schema.
                        Do While ((s1.Position <> s1.Length) _
                                    AndAlso (s1.ReadByte = s2.ReadByte))


                        Loop
                        If (s1.Position = s1.Length) Then
                            Return type
                        End If
                    End If

                Loop
            Finally
                ' Both memory streams are closed on every exit path, including the early Return
                ' inside the loop.
                If (Not (s1) Is Nothing) Then
                    s1.Close()
                End If
                If (Not (s2) Is Nothing) Then
                    s2.Close()
                End If
            End Try
        End If
        ' Reached when no matching schema was found, so this dataset's schema is added to xs
        ' before the type is returned.
        xs.Add(dsSchema)
        Return type
    End Function

    ''' <summary>
    ''' Same signature as the table's nested delegate, declared at dataset level.
    ''' </summary>
    Public Delegate Sub PosLoyaltyCardLogsRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbPosLoyaltyCardLogs.clsDtPosLoyaltyCardLogsRowChangeEventArgs)

End Class
