' Defines a typed table and a typed row for printer settings, plus the event-argument type its row
' events carry. The table creates its nine non-nullable columns in InitClass, or, when the columns
' already exist, rebinds its column fields by name in InitVars. The row properties read and write
' through those cached column fields. Every row is created through the base NewRow path, which
' routes to NewRowFromBuilder, so each row is a clsDrPosPrinter that holds a reference to its
' owning table. Row change and delete notifications go first to the base DataTable events and are
' then raised again as typed events carrying the row and its action.
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Data

''' <summary>
''' Represents the strongly named DataTable class.
''' </summary>
Partial Public NotInheritable Class clsDbPosPrinter

    Partial Public Class clsDtPosPrinter
        Inherits TypedTableBase(Of clsDrPosPrinter)

        ''' <summary>
        ''' Points each column field at the column of the same name already in Columns. This covers
        ''' a table whose columns were built elsewhere, which the data set does after Clone and
        ''' after reading XML. A name that is not found leaves its field Nothing, and any row
        ''' property that uses that field then fails.
        ''' </summary>
        Friend Sub InitVars()
            Me.m_dcPosPrinterID = Me.Columns(clsDbPosPrinter.FieldNamePosPrinterID)
            Me.m_dcName = Me.Columns(clsDbPosPrinter.FieldNameName)
            Me.m_dcReceiptName = Me.Columns(clsDbPosPrinter.FieldNameReceiptName)
            Me.m_dcDevice = Me.Columns(clsDbPosPrinter.FieldNameDevice)
            Me.m_dcPrinterType = Me.Columns(clsDbPosPrinter.FieldNamePrinterType)
            Me.m_dcWidthChars = Me.Columns(clsDbPosPrinter.FieldNameWidthChars)
            Me.m_dcFontSize = Me.Columns(clsDbPosPrinter.FieldNameFontSize)
            Me.m_dcCutDots = Me.Columns(clsDbPosPrinter.FieldNameCutDots)
            Me.m_dcActive = Me.Columns(clsDbPosPrinter.FieldNameActive)
        End Sub

        ''' <summary>
        ''' Creates the columns in a fixed order, which sets their ordinals. Every column is marked
        ''' AllowDBNull False, so a row can be added only once all nine values are set; otherwise
        ''' Rows.Add raises NoNullAllowedException. No DefaultValue is given, so a fresh row holds
        ''' DBNull in every column.
        ''' </summary>
        Private Sub InitClass()
            Me.m_dcPosPrinterID = New DataColumn(clsDbPosPrinter.FieldNamePosPrinterID, GetType(Guid), Nothing, MappingType.Element)
            Me.m_dcPosPrinterID.AllowDBNull = False
            Me.Columns.Add(Me.m_dcPosPrinterID)
            Me.m_dcName = New DataColumn(clsDbPosPrinter.FieldNameName, GetType(String), Nothing, MappingType.Element)
            Me.m_dcName.AllowDBNull = False
            Me.Columns.Add(Me.m_dcName)
            Me.m_dcReceiptName = New DataColumn(clsDbPosPrinter.FieldNameReceiptName, GetType(String), Nothing, MappingType.Element)
            Me.m_dcReceiptName.AllowDBNull = False
            Me.Columns.Add(Me.m_dcReceiptName)
            Me.m_dcDevice = New DataColumn(clsDbPosPrinter.FieldNameDevice, GetType(String), Nothing, MappingType.Element)
            Me.m_dcDevice.AllowDBNull = False
            Me.Columns.Add(Me.m_dcDevice)
            Me.m_dcPrinterType = New DataColumn(clsDbPosPrinter.FieldNamePrinterType, GetType(Integer), Nothing, MappingType.Element)
            Me.m_dcPrinterType.AllowDBNull = False
            Me.Columns.Add(Me.m_dcPrinterType)
            Me.m_dcWidthChars = New DataColumn(clsDbPosPrinter.FieldNameWidthChars, GetType(Integer), Nothing, MappingType.Element)
            Me.m_dcWidthChars.AllowDBNull = False
            Me.Columns.Add(Me.m_dcWidthChars)
            Me.m_dcFontSize = New DataColumn(clsDbPosPrinter.FieldNameFontSize, GetType(Double), Nothing, MappingType.Element)
            Me.m_dcFontSize.AllowDBNull = False
            Me.Columns.Add(Me.m_dcFontSize)
            Me.m_dcCutDots = New DataColumn(clsDbPosPrinter.FieldNameCutDots, GetType(Integer), Nothing, MappingType.Element)
            Me.m_dcCutDots.AllowDBNull = False
            Me.Columns.Add(Me.m_dcCutDots)
            Me.m_dcActive = New DataColumn(clsDbPosPrinter.FieldNameActive, GetType(Boolean), Nothing, MappingType.Element)
            Me.m_dcActive.AllowDBNull = False
            Me.Columns.Add(Me.m_dcActive)
        End Sub

        ''' <summary>
        ''' Because NewRow goes through NewRowFromBuilder, this cast always succeeds. The row starts
        ''' detached and only joins the table when it is filled and passed to Rows.Add.
        ''' </summary>
        Public Function NewPosPrinterRow() As clsDrPosPrinter
            Return CType(Me.NewRow, clsDrPosPrinter)
        End Function

        ''' <summary>
        ''' The base table calls this for every row it makes, including loaded and merged rows,
        ''' which keeps every row in the table typed.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrPosPrinter(builder)
        End Function

        ''' <summary>
        ''' Lets the base table allocate arrays of the typed row when it returns row arrays.
        ''' </summary>
        Protected Overrides Function GetRowType() As Type
            Return GetType(clsDrPosPrinter)
        End Function

        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            ' The base call runs first, so handlers of the plain RowChanged event see the change
            ' before typed handlers do. Testing the event's backing field skips building event
            ' args when there are no subscribers.
            MyBase.OnRowChanged(e)
            If (Not (Me.PosPrinterRowChangedEvent) Is Nothing) Then
                RaiseEvent PosPrinterRowChanged(Me, New clsDtPosPrinterRowChangeEventArgs(CType(e.Row, clsDrPosPrinter), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.PosPrinterRowChangingEvent) Is Nothing) Then
                RaiseEvent PosPrinterRowChanging(Me, New clsDtPosPrinterRowChangeEventArgs(CType(e.Row, clsDrPosPrinter), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.PosPrinterRowDeletedEvent) Is Nothing) Then
                RaiseEvent PosPrinterRowDeleted(Me, New clsDtPosPrinterRowChangeEventArgs(CType(e.Row, clsDrPosPrinter), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Follows the same order as the three overrides above: the base event first, then the
        ''' typed event only when it has handlers.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.PosPrinterRowDeletingEvent) Is Nothing) Then
                RaiseEvent PosPrinterRowDeleting(Me, New clsDtPosPrinterRowChangeEventArgs(CType(e.Row, clsDrPosPrinter), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Rows.Remove takes the row out of the collection at once rather than marking it Deleted,
        ''' so no pending delete is left for a later update to send.
        ''' </summary>
        Public Sub RemovePosPrinterRow(ByVal row As clsDrPosPrinter)
            Rows.Remove(row)
        End Sub

        Public Delegate Sub PosPrinterRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPosPrinterRowChangeEventArgs)

    End Class

    ''' <summary>
    ''' Represents strongly named DataRow class.
    ''' </summary>
    Public Class clsDrPosPrinter
        Inherits DataRow

        ''' <summary>
        ''' Caches the owning table once, so each property reaches its column field without casting
        ''' Table on every access.
        ''' </summary>
        Private m_dtPosPrinter As clsDbPosPrinter.clsDtPosPrinter

        ''' <summary>
        ''' Only the table's NewRowFromBuilder supplies the builder, so Table is already a
        ''' clsDtPosPrinter when this cast runs.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.m_dtPosPrinter = CType(Me.Table, clsDtPosPrinter)
        End Sub

        Public Property PosPrinterID() As Guid
            Get
                Dim o As Object = Item(Me.m_dtPosPrinter.PosPrinterIDColumn)
                If (o Is Nothing) Then Return Nothing
                Return CType(o, Guid)
            End Get
            Set(ByVal value As Guid)
                Item(Me.m_dtPosPrinter.PosPrinterIDColumn) = value
            End Set
        End Property

        Public Property Name() As String
            Get
                ' Like the other getters here, this cast throws InvalidCastException while the
                ' column still holds DBNull, which is true of every column in a fresh row.
                Return CType(Item(Me.m_dtPosPrinter.NameColumn), String)
            End Get
            Set(ByVal value As String)
                Item(Me.m_dtPosPrinter.NameColumn) = value
            End Set
        End Property

        Public Property ReceiptName() As String
            Get
                Return CType(Item(Me.m_dtPosPrinter.ReceiptNameColumn), String)
            End Get
            Set(ByVal value As String)
                Item(Me.m_dtPosPrinter.ReceiptNameColumn) = value
            End Set
        End Property

        Public Property Device() As String
            Get
                Return CType(Item(Me.m_dtPosPrinter.DeviceColumn), String)
            End Get
            Set(ByVal value As String)
                Item(Me.m_dtPosPrinter.DeviceColumn) = value
            End Set
        End Property

        Public Property PrinterType() As Integer
            Get
                Return CType(Item(Me.m_dtPosPrinter.PrinterTypeColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                Item(Me.m_dtPosPrinter.PrinterTypeColumn) = value
            End Set
        End Property

        Public Property WidthChars() As Integer
            Get
                Return CType(Item(Me.m_dtPosPrinter.WidthCharsColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                Item(Me.m_dtPosPrinter.WidthCharsColumn) = value
            End Set
        End Property

        Public Property FontSize() As Double
            Get
                Return CType(Item(Me.m_dtPosPrinter.FontSizeColumn), Double)
            End Get
            Set(ByVal value As Double)
                Item(Me.m_dtPosPrinter.FontSizeColumn) = value
            End Set
        End Property

        Public Property CutDots() As Integer
            Get
                Return CType(Item(Me.m_dtPosPrinter.CutDotsColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                Item(Me.m_dtPosPrinter.CutDotsColumn) = value
            End Set
        End Property

        Public Property Active() As Boolean
            Get
                Return CType(Item(Me.m_dtPosPrinter.ActiveColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Item(Me.m_dtPosPrinter.ActiveColumn) = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Row event argument class
    ''' </summary>
    Public Class clsDtPosPrinterRowChangeEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' These are set only in the constructor and exposed read-only, so a handler cannot replace
        ''' the row or the action seen by later handlers.
        ''' </summary>
        Private eventRow As clsDrPosPrinter
        Private eventAction As DataRowAction

        Public Sub New(ByVal row As clsDrPosPrinter, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrPosPrinter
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
