' Defines a strongly typed ADO.NET table and row for product menu entries. Each entry holds an
' identifier, an optional parent identifier, a page, position and size, caption text, an optional
' image, a product code, and optional font and color settings. The table builds its eighteen
' columns in InitClass, caches them in fields through InitVars, and creates its rows through
' NewRowFromBuilder so they come back as clsDrPosProductMenu. Rows read and write values through
' those cached columns, and optional columns turn a DBNull read into StrongTypingException. Row
' changes and deletions are forwarded as typed events carrying a
' clsDtPosProductMenuRowChangeEventArgs.
Partial Public NotInheritable Class clsDbPosProductMenu
    Partial Public Class clsDtPosProductMenu
        Inherits TypedTableBase(Of clsDrPosProductMenu)

        ''' <summary>
        ''' Raised from OnRowDeleted after the base DataTable has finished its own deletion
        ''' handling. Handlers get a row whose current values may no longer be readable, because a
        ''' current-version read on a deleted row throws DeletedRowInaccessibleException.
        ''' </summary>
        Public Event PosProductMenuRowDeleted As PosProductMenuRowChangeEventHandler

        ''' <summary>
        ''' Adds a row the caller built with NewPosProductMenuRow and filled in. The Rows collection
        ''' enforces the AllowDBNull settings at this point, so a required column left as DBNull
        ''' makes this throw NoNullAllowedException.
        ''' </summary>
        Public Overloads Sub AddPosProductMenuRow(ByVal row As clsDrPosProductMenu)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Builds, fills and adds a row in one call. Every optional Guid and numeric column is
        ''' passed as a non-nullable value, so this overload cannot leave those columns DBNull:
        ''' passing Guid.Empty stores an empty Guid, not a null parent. To leave them null, create
        ''' the row with NewPosProductMenuRow, call the Set...Null methods, and add it with the
        ''' other overload.
        ''' </summary>
        Public Overloads Function AddPosProductMenuRow(ByVal ProductMenuGuid As Guid, ByVal ProductMenuParentGuid As Guid, ByVal ProductMenuPage As Integer, ByVal ProductMenuXPos As Integer, ByVal ProductMenuYPos As Integer, ByVal ProductMenuWidth As Integer, ByVal ProductMenuHeight As Integer, ByVal ProductMenuText As String, ByVal ProductMenuImage() As Byte, ByVal ProductMenuProductCode As String, ByVal ProductMenuFont As String, ByVal ProductMenuFontSize As Decimal, ByVal ProductMenuFontStyle As Integer, ByVal ProductMenuFontAlignment As Integer, ByVal ProductMenuFontColor As Integer, ByVal ProductMenuFontOutlineColor As Integer, ByVal ProductMenuOutlineSize As Decimal, ByVal ProductMenuBackgroundColor As Integer) As clsDrPosProductMenu
            Dim rowclsDtPosProductMenuRow As clsDrPosProductMenu = CType(Me.NewRow, clsDrPosProductMenu)
            ' ItemArray assigns by position, so this order must match the order in which InitClass
            ' adds columns. Element 0 goes to the Guid column, element 8 (the image bytes) goes to
            ' the ninth column, and so on up to element 17 for the background color. Reordering
            ' either list puts values in the wrong columns, or fails on a type mismatch.
            Dim columnValuesArray() As Object = New Object() {ProductMenuGuid, ProductMenuParentGuid, ProductMenuPage, ProductMenuXPos, ProductMenuYPos, ProductMenuWidth, ProductMenuHeight, ProductMenuText, ProductMenuImage, ProductMenuProductCode, ProductMenuFont, ProductMenuFontSize, ProductMenuFontStyle, ProductMenuFontAlignment, ProductMenuFontColor, ProductMenuFontOutlineColor, ProductMenuOutlineSize, ProductMenuBackgroundColor}
            rowclsDtPosProductMenuRow.ItemArray = columnValuesArray
            ' Adding enforces the required columns, so the row is returned only once it is part of
            ' the table. If the add throws, the row stays detached and the table is unchanged.
            Me.Rows.Add(rowclsDtPosProductMenuRow)
            Return rowclsDtPosProductMenuRow
        End Function

        ''' <summary>
        ''' MyBase.Clone copies the schema into a new instance obtained from CreateInstance.
        ''' InitVars then rebinds the cached column fields, by name, to the clone's own columns, so
        ''' typed row accessors on the clone read from the right table.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As clsDtPosProductMenu = CType(MyBase.Clone, clsDtPosProductMenu)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' The base DataTable calls this when it needs an empty table of the same kind, as during
        ''' Clone or Copy, so the result is this typed class rather than a plain DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtPosProductMenu
        End Function

        ''' <summary>
        ''' Looks up each column by its field name and caches it, so it works on any instance whose
        ''' schema already exists, such as a clone. If a name is absent, the DataColumnCollection
        ''' indexer returns Nothing and the matching row property fails when used.
        ''' </summary>
        Friend Sub InitVars()
            Me.m_dcProductMenuGuid = MyBase.Columns(FieldNameProductMenuGuid)
            Me.m_dcProductMenuParentGuid = MyBase.Columns(FieldNameProductMenuParentGuid)
            Me.m_dcProductMenuPage = MyBase.Columns(FieldNameProductMenuPage)
            Me.m_dcProductMenuXPos = MyBase.Columns(FieldNameProductMenuXPos)
            Me.m_dcProductMenuYPos = MyBase.Columns(FieldNameProductMenuYPos)
            Me.m_dcProductMenuWidth = MyBase.Columns(FieldNameProductMenuWidth)
            Me.m_dcProductMenuHeight = MyBase.Columns(FieldNameProductMenuHeight)
            Me.m_dcProductMenuText = MyBase.Columns(FieldNameProductMenuText)
            Me.m_dcProductMenuImage = MyBase.Columns(FieldNameProductMenuImage)
            Me.m_dcProductMenuProductCode = MyBase.Columns(FieldNameProductMenuProductCode)
            Me.m_dcProductMenuFont = MyBase.Columns(FieldNameProductMenuFont)
            Me.m_dcProductMenuFontSize = MyBase.Columns(FieldNameProductMenuFontSize)
            Me.m_dcProductMenuFontStyle = MyBase.Columns(FieldNameProductMenuFontStyle)
            Me.m_dcProductMenuFontAlignment = MyBase.Columns(FieldNameProductMenuFontAlignment)
            Me.m_dcProductMenuFontColor = MyBase.Columns(FieldNameProductMenuFontColor)
            Me.m_dcProductMenuFontOutlineColor = MyBase.Columns(FieldNameProductMenuFontOutlineColor)
            Me.m_dcProductMenuOutlineSize = MyBase.Columns(FieldNameProductMenuOutlineSize)
            Me.m_dcProductMenuBackgroundColor = MyBase.Columns(FieldNameProductMenuBackgroundColor)
        End Sub

        ''' <summary>
        ''' Creates the schema: eighteen columns in a fixed order that AddPosProductMenuRow relies
        ''' on, each stored in its cache field as it is added. AllowDBNull = False marks the eight
        ''' required columns: Guid, page, both positions, width, height, text and product code. The
        ''' other ten accept DBNull and have matching Is...Null and Set...Null methods on the row
        ''' class. No DefaultValue is set, so a new row starts with DBNull in every column until
        ''' values are assigned.
        ''' </summary>
        Private Sub InitClass()
            Me.m_dcProductMenuGuid = New DataColumn(FieldNameProductMenuGuid, GetType(Guid), Nothing, MappingType.Element)
            Me.m_dcProductMenuGuid.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcProductMenuGuid)
            Me.m_dcProductMenuParentGuid = New DataColumn(FieldNameProductMenuParentGuid, GetType(Guid), Nothing, MappingType.Element)
            ' The parent identifier is optional. Its row getter throws when the value is DBNull,
            ' so callers check IsProductMenuParentGuidNull first.
            Me.m_dcProductMenuParentGuid.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcProductMenuParentGuid)
            Me.m_dcProductMenuPage = New DataColumn(FieldNameProductMenuPage, GetType(Integer), Nothing, MappingType.Element)
            Me.m_dcProductMenuPage.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcProductMenuPage)
            Me.m_dcProductMenuXPos = New DataColumn(FieldNameProductMenuXPos, GetType(Integer), Nothing, MappingType.Element)
            Me.m_dcProductMenuXPos.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcProductMenuXPos)
            Me.m_dcProductMenuYPos = New DataColumn(FieldNameProductMenuYPos, GetType(Integer), Nothing, MappingType.Element)
            Me.m_dcProductMenuYPos.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcProductMenuYPos)
            Me.m_dcProductMenuWidth = New DataColumn(FieldNameProductMenuWidth, GetType(Integer), Nothing, MappingType.Element)
            Me.m_dcProductMenuWidth.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcProductMenuWidth)
            Me.m_dcProductMenuHeight = New DataColumn(FieldNameProductMenuHeight, GetType(Integer), Nothing, MappingType.Element)
            Me.m_dcProductMenuHeight.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcProductMenuHeight)
            Me.m_dcProductMenuText = New DataColumn(FieldNameProductMenuText, GetType(String), Nothing, MappingType.Element)
            Me.m_dcProductMenuText.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcProductMenuText)
            ' Image bytes live in a Byte() column with MappingType.Element, like every column
            ' here, so XML serialization writes each value as a child element.
            Me.m_dcProductMenuImage = New DataColumn(FieldNameProductMenuImage, GetType(Byte()), Nothing, MappingType.Element)
            Me.m_dcProductMenuImage.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcProductMenuImage)
            Me.m_dcProductMenuProductCode = New DataColumn(FieldNameProductMenuProductCode, GetType(String), Nothing, MappingType.Element)
            Me.m_dcProductMenuProductCode.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcProductMenuProductCode)
            Me.m_dcProductMenuFont = New DataColumn(FieldNameProductMenuFont, GetType(String), Nothing, MappingType.Element)
            Me.m_dcProductMenuFont.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcProductMenuFont)
            Me.m_dcProductMenuFontSize = New DataColumn(FieldNameProductMenuFontSize, GetType(Decimal), Nothing, MappingType.Element)
            Me.m_dcProductMenuFontSize.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcProductMenuFontSize)
            Me.m_dcProductMenuFontStyle = New DataColumn(FieldNameProductMenuFontStyle, GetType(Integer), Nothing, MappingType.Element)
            Me.m_dcProductMenuFontStyle.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcProductMenuFontStyle)
            Me.m_dcProductMenuFontAlignment = New DataColumn(FieldNameProductMenuFontAlignment, GetType(Integer), Nothing, MappingType.Element)
            Me.m_dcProductMenuFontAlignment.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcProductMenuFontAlignment)
            Me.m_dcProductMenuFontColor = New DataColumn(FieldNameProductMenuFontColor, GetType(Integer), Nothing, MappingType.Element)
            Me.m_dcProductMenuFontColor.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcProductMenuFontColor)
            Me.m_dcProductMenuFontOutlineColor = New DataColumn(FieldNameProductMenuFontOutlineColor, GetType(Integer), Nothing, MappingType.Element)
            Me.m_dcProductMenuFontOutlineColor.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcProductMenuFontOutlineColor)
            Me.m_dcProductMenuOutlineSize = New DataColumn(FieldNameProductMenuOutlineSize, GetType(Decimal), Nothing, MappingType.Element)
            Me.m_dcProductMenuOutlineSize.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcProductMenuOutlineSize)
            Me.m_dcProductMenuBackgroundColor = New DataColumn(FieldNameProductMenuBackgroundColor, GetType(Integer), Nothing, MappingType.Element)
            Me.m_dcProductMenuBackgroundColor.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcProductMenuBackgroundColor)
        End Sub

        ''' <summary>
        ''' Returns a detached row built through NewRowFromBuilder. It is not in Rows until
        ''' AddPosProductMenuRow(row) is called, and every column starts as DBNull, so the required
        ''' ones must be set before adding.
        ''' </summary>
        Public Function NewPosProductMenuRow() As clsDrPosProductMenu
            Return CType(Me.NewRow, clsDrPosProductMenu)
        End Function

        ''' <summary>
        ''' Rows created through NewRow and the base table's own row creation come from here. That
        ''' is what lets the CType casts to clsDrPosProductMenu elsewhere in this class succeed.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrPosProductMenu(builder)
        End Function

        ''' <summary>
        ''' Tells the base DataTable which row class to use when it builds typed row arrays.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrPosProductMenu)
        End Function

        ''' <summary>
        ''' The base handler runs first, so ordinary RowChanged subscribers and internal bookkeeping
        ''' complete before the typed event fires. The Nothing test reads the event's hidden backing
        ''' field. RaiseEvent does nothing without subscribers anyway, so the test only avoids
        ''' building the event-args object.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.PosProductMenuRowChangedEvent) Is Nothing) Then
                RaiseEvent PosProductMenuRowChanged(Me, New clsDtPosProductMenuRowChangeEventArgs(CType(e.Row, clsDrPosProductMenu), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Fires before a change is applied. An exception thrown by a handler of the typed event
        ''' propagates out of the call that made the change.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.PosProductMenuRowChangingEvent) Is Nothing) Then
                RaiseEvent PosProductMenuRowChanging(Me, New clsDtPosProductMenuRowChangeEventArgs(CType(e.Row, clsDrPosProductMenu), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' e.Action is DataRowAction.Delete here, and the typed args carry the same row and action
        ''' the base event received.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.PosProductMenuRowDeletedEvent) Is Nothing) Then
                RaiseEvent PosProductMenuRowDeleted(Me, New clsDtPosProductMenuRowChangeEventArgs(CType(e.Row, clsDrPosProductMenu), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Raised before the row is marked deleted, so handlers can still read its current values
        ''' here, unlike in PosProductMenuRowDeleted.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.PosProductMenuRowDeletingEvent) Is Nothing) Then
                RaiseEvent PosProductMenuRowDeleting(Me, New clsDtPosProductMenuRowChangeEventArgs(CType(e.Row, clsDrPosProductMenu), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Rows.Remove drops the row at once instead of marking it deleted, so no Deleted row state
        ''' is left for a data adapter to send as a delete. Use the row's Delete method when the
        ''' removal must be tracked.
        ''' </summary>
        Public Sub RemovePosProductMenuRow(ByVal row As clsDrPosProductMenu)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Signature shared by the changing, changed, deleting and deleted events. e carries the
        ''' typed row and the DataRowAction.
        ''' </summary>
        Public Delegate Sub PosProductMenuRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPosProductMenuRowChangeEventArgs)

    End Class

    ''' <summary>
    ''' Typed row whose properties map one-to-one onto the table's columns. Required columns have a
    ''' plain getter. Optional ones wrap the read in a Try and have paired Is...Null and Set...Null
    ''' methods.
    ''' </summary>
    Public Class clsDrPosProductMenu
        Inherits DataRow

        ''' <summary>
        ''' The owning table, cached once at construction so each property reaches its column field
        ''' without casting Me.Table on every access.
        ''' </summary>
        Private m_dtPosProductMenu As clsDtPosProductMenu

        ''' <summary>
        ''' Called from NewRowFromBuilder with the builder that attaches the row to its table. Being
        ''' Friend keeps code outside the assembly from constructing rows directly.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.m_dtPosProductMenu = CType(Me.Table, clsDtPosProductMenu)
        End Sub

        ''' <summary>
        ''' Required column, so no Try is used. On a new row that has not been assigned yet, the
        ''' value is DBNull and CType throws InvalidCastException directly rather than
        ''' StrongTypingException.
        ''' </summary>
        Public Property ProductMenuGuid() As Guid
            Get
                Dim result As Object = Me(Me.m_dtPosProductMenu.ProductMenuGuidColumn)
                If (result Is Nothing) Then
                    Return CType(Nothing, Guid)
                Else
                    Return CType(result, Guid)
                End If
            End Get
            Set(ByVal value As Guid)
                Me(Me.m_dtPosProductMenu.ProductMenuGuidColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Optional column. The Try turns the InvalidCastException from converting DBNull into a
        ''' StrongTypingException that names the column, so callers test IsProductMenuParentGuidNull
        ''' before reading.
        ''' </summary>
        Public Property ProductMenuParentGuid() As Guid
            Get
                Try
                    Dim result As Object = Me(Me.m_dtPosProductMenu.ProductMenuParentGuidColumn)
                    If (result Is Nothing) Then
                        Return CType(Nothing, Guid)
                    Else
                        Return CType(result, Guid)
                    End If
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductMenuParentGuid' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Guid)
                ' A Guid cannot be Nothing, so assigning here always stores a real value,
                ' Guid.Empty included. Clearing the parent goes through
                ' SetProductMenuParentGuidNull.
                Me(Me.m_dtPosProductMenu.ProductMenuParentGuidColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Checks the current value for DBNull without triggering the getter's exception.
        ''' </summary>
        Public Function IsProductMenuParentGuidNull() As Boolean
            Return Me.IsNull(Me.m_dtPosProductMenu.ProductMenuParentGuidColumn)
        End Function

        ''' <summary>
        ''' Convert.DBNull is DBNull.Value. Storing it clears the column, which the Guid-typed
        ''' property setter cannot express.
        ''' </summary>
        Public Sub SetProductMenuParentGuidNull()
            Me(Me.m_dtPosProductMenu.ProductMenuParentGuidColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Required integers such as page, position and size are read without a Try, so a DBNull
        ''' value surfaces as InvalidCastException. AddPosProductMenuRow or the setters must fill
        ''' them before the row is added.
        ''' </summary>
        Public Property ProductMenuPage() As Integer
            Get
                Return CType(Me(Me.m_dtPosProductMenu.ProductMenuPageColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPosProductMenu.ProductMenuPageColumn) = value
            End Set
        End Property

        Public Property ProductMenuXPos() As Integer
            Get
                Return CType(Me(Me.m_dtPosProductMenu.ProductMenuXPosColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPosProductMenu.ProductMenuXPosColumn) = value
            End Set
        End Property

        Public Property ProductMenuYPos() As Integer
            Get
                Return CType(Me(Me.m_dtPosProductMenu.ProductMenuYPosColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPosProductMenu.ProductMenuYPosColumn) = value
            End Set
        End Property

        Public Property ProductMenuWidth() As Integer
            Get
                Return CType(Me(Me.m_dtPosProductMenu.ProductMenuWidthColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPosProductMenu.ProductMenuWidthColumn) = value
            End Set
        End Property

        Public Property ProductMenuHeight() As Integer
            Get
                Return CType(Me(Me.m_dtPosProductMenu.ProductMenuHeightColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPosProductMenu.ProductMenuHeightColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The caption is required, and the column's AllowDBNull = False is what rejects a DBNull
        ''' caption when the row is added or, once in the table, when the value is set.
        ''' </summary>
        Public Property ProductMenuText() As String
            Get
                Return CType(Me(Me.m_dtPosProductMenu.ProductMenuTextColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtPosProductMenu.ProductMenuTextColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Optional binary column. DBNull cannot be cast to Byte(), so the getter raises
        ''' StrongTypingException; test IsProductMenuImageNull first.
        ''' </summary>
        Public Property ProductMenuImage() As Byte()
            Get
                Try
                    Return CType(Me(Me.m_dtPosProductMenu.ProductMenuImageColumn), Byte())
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductMenuImage' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Byte())
                Me(Me.m_dtPosProductMenu.ProductMenuImageColumn) = value
            End Set
        End Property

        Public Function IsProductMenuImageNull() As Boolean
            Return Me.IsNull(Me.m_dtPosProductMenu.ProductMenuImageColumn)
        End Function

        Public Sub SetProductMenuImageNull()
            Me(Me.m_dtPosProductMenu.ProductMenuImageColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Required like the caption; the getter has no Try, so DBNull here gives
        ''' InvalidCastException.
        ''' </summary>
        Public Property ProductMenuProductCode() As String
            Get
                Return CType(Me(Me.m_dtPosProductMenu.ProductMenuProductCodeColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtPosProductMenu.ProductMenuProductCodeColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Optional font name. The remaining font, outline and color properties follow the same
        ''' Try, Is...Null and Set...Null pattern, each throwing StrongTypingException when read
        ''' while DBNull.
        ''' </summary>
        Public Property ProductMenuFont() As String
            Get
                Try
                    Return CType(Me(Me.m_dtPosProductMenu.ProductMenuFontColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductMenuFont' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtPosProductMenu.ProductMenuFontColumn) = value
            End Set
        End Property

        Public Function IsProductMenuFontNull() As Boolean
            Return Me.IsNull(Me.m_dtPosProductMenu.ProductMenuFontColumn)
        End Function

        Public Sub SetProductMenuFontNull()
            Me(Me.m_dtPosProductMenu.ProductMenuFontColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' A Decimal column, so fractional sizes such as 10.5 are kept exactly. Reading it while
        ''' DBNull throws StrongTypingException.
        ''' </summary>
        Public Property ProductMenuFontSize() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtPosProductMenu.ProductMenuFontSizeColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductMenuFontSize' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtPosProductMenu.ProductMenuFontSizeColumn) = value
            End Set
        End Property

        Public Function IsProductMenuFontSizeNull() As Boolean
            Return Me.IsNull(Me.m_dtPosProductMenu.ProductMenuFontSizeColumn)
        End Function

        Public Sub SetProductMenuFontSizeNull()
            Me(Me.m_dtPosProductMenu.ProductMenuFontSizeColumn) = Convert.DBNull
        End Sub

        Public Property ProductMenuFontStyle() As Integer
            Get
                Try
                    Return CType(Me(Me.m_dtPosProductMenu.ProductMenuFontStyleColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductMenuFontStyle' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPosProductMenu.ProductMenuFontStyleColumn) = value
            End Set
        End Property

        Public Function IsProductMenuFontStyleNull() As Boolean
            Return Me.IsNull(Me.m_dtPosProductMenu.ProductMenuFontStyleColumn)
        End Function

        Public Sub SetProductMenuFontStyleNull()
            Me(Me.m_dtPosProductMenu.ProductMenuFontStyleColumn) = Convert.DBNull
        End Sub

        Public Property ProductMenuFontAlignment() As Integer
            Get
                Try
                    Return CType(Me(Me.m_dtPosProductMenu.ProductMenuFontAlignmentColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductMenuFontAlignment' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPosProductMenu.ProductMenuFontAlignmentColumn) = value
            End Set
        End Property

        Public Function IsProductMenuFontAlignmentNull() As Boolean
            Return Me.IsNull(Me.m_dtPosProductMenu.ProductMenuFontAlignmentColumn)
        End Function

        Public Sub SetProductMenuFontAlignmentNull()
            Me(Me.m_dtPosProductMenu.ProductMenuFontAlignmentColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Colors are stored as plain Integer values. This row class does no conversion, so the
        ''' code that reads the number decides what it means.
        ''' </summary>
        Public Property ProductMenuFontColor() As Integer
            Get
                Try
                    Return CType(Me(Me.m_dtPosProductMenu.ProductMenuFontColorColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductMenuFontColor' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPosProductMenu.ProductMenuFontColorColumn) = value
            End Set
        End Property

        Public Function IsProductMenuFontColorNull() As Boolean
            Return Me.IsNull(Me.m_dtPosProductMenu.ProductMenuFontColorColumn)
        End Function

        Public Sub SetProductMenuFontColorNull()
            Me(Me.m_dtPosProductMenu.ProductMenuFontColorColumn) = Convert.DBNull
        End Sub

        Public Property ProductMenuFontOutlineColor() As Integer
            Get
                Try
                    Return CType(Me(Me.m_dtPosProductMenu.ProductMenuFontOutlineColorColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductMenuFontOutlineColor' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPosProductMenu.ProductMenuFontOutlineColorColumn) = value
            End Set
        End Property

        Public Function IsProductMenuFontOutlineColorNull() As Boolean
            Return Me.IsNull(Me.m_dtPosProductMenu.ProductMenuFontOutlineColorColumn)
        End Function

        Public Sub SetProductMenuFontOutlineColorNull()
            Me(Me.m_dtPosProductMenu.ProductMenuFontOutlineColorColumn) = Convert.DBNull
        End Sub

        Public Property ProductMenuOutlineSize() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtPosProductMenu.ProductMenuOutlineSizeColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductMenuOutlineSize' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtPosProductMenu.ProductMenuOutlineSizeColumn) = value
            End Set
        End Property

        Public Function IsProductMenuOutlineSizeNull() As Boolean
            Return Me.IsNull(Me.m_dtPosProductMenu.ProductMenuOutlineSizeColumn)
        End Function

        Public Sub SetProductMenuOutlineSizeNull()
            Me(Me.m_dtPosProductMenu.ProductMenuOutlineSizeColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' The last optional column, matching the last element (index 17) of AddPosProductMenuRow's
        ''' value array.
        ''' </summary>
        Public Property ProductMenuBackgroundColor() As Integer
            Get
                Try
                    Return CType(Me(Me.m_dtPosProductMenu.ProductMenuBackgroundColorColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductMenuBackgroundColor' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPosProductMenu.ProductMenuBackgroundColorColumn) = value
            End Set
        End Property

        Public Function IsProductMenuBackgroundColorNull() As Boolean
            Return Me.IsNull(Me.m_dtPosProductMenu.ProductMenuBackgroundColorColumn)
        End Function

        ''' <summary>
        ''' Clears the background color by storing DBNull. After that,
        ''' IsProductMenuBackgroundColorNull returns True and the getter throws
        ''' StrongTypingException.
        ''' </summary>
        Public Sub SetProductMenuBackgroundColorNull()
            Me(Me.m_dtPosProductMenu.ProductMenuBackgroundColorColumn) = Convert.DBNull
        End Sub

    End Class

    ''' <summary>
    ''' Immutable carrier for the typed events: the row and action are captured when the event is
    ''' raised and exposed read-only.
    ''' </summary>
    Public Class clsDtPosProductMenuRowChangeEventArgs
        Inherits EventArgs

        Private eventRow As clsDrPosProductMenu
        Private eventAction As DataRowAction

        ''' <summary>
        ''' The row is kept as a reference, so handlers see the live row and whatever state it has
        ''' when they read it, not a snapshot.
        ''' </summary>
        Public Sub New(ByVal row As clsDrPosProductMenu, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrPosProductMenu
            Get
                Return Me.eventRow
            End Get
        End Property

        ''' <summary>
        ''' Mirrors the base event's DataRowAction, for example Add, Change or Delete, taken
        ''' straight from the DataRowChangeEventArgs.
        ''' </summary>
        Public ReadOnly Property Action() As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property

    End Class

End Class
