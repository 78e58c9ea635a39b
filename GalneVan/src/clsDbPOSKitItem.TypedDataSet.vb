' Defines a strongly typed in-memory table of kit item records with three parts: clsDtPOSKitItem
' builds and owns thirteen typed columns; clsDrPOSKitItem exposes each column as a typed property
' with a null test and a null setter; clsDtPOSKitItemRowChangeEventArgs hands a typed row and its
' action to listeners. Rows come from the table's NewRow, which goes through NewRowFromBuilder so
' each row is a clsDrPOSKitItem, and are attached with AddPOSKitItemRow. Rows find their columns
' through the table's m_dc fields, which InitClass creates and InitVars re-reads by name. Changes
' flow from the base DataTable hooks into the typed events.
Partial Public NotInheritable Class clsDbPOSKitItem
    Partial Public Class clsDtPOSKitItem
        Inherits TypedTableBase(Of clsDrPOSKitItem)

        ''' <summary>
        ''' Attaches a row built beforehand, normally by NewPOSKitItemRow. Rows.Add throws if the
        ''' row belongs to another table or is already attached. Because POSKitItemID refuses DBNull
        ''' and has no default, a row whose ID was never set is rejected with
        ''' NoNullAllowedException.
        ''' </summary>
        Public Overloads Sub AddPOSKitItemRow(ByVal row As clsDrPOSKitItem)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Builds, fills and attaches a row in one call and returns it so the caller keeps a
        ''' reference. Parameters map to columns by position, not by name.
        ''' </summary>
        Public Overloads Function AddPOSKitItemRow(
                ByVal POSKitItemID As System.Guid,
                ByVal POSKitID As System.Guid,
                ByVal ProductCode As String,
                ByVal ProductCategoryID As Integer,
                ByVal ProductTypeID As Integer,
                ByVal ProductLocationID As Integer,
                ByVal ProductGrade As String,
                ByVal POSKitItemQty As Decimal,
                ByVal POSKitItemTolerance As Decimal,
                ByVal POSKitItmeAllowInterchange As Boolean,
                ByVal POSKitItemIsActive As Boolean,
                ByVal POSKitItemCreated As Date,
                ByVal POSKitItemModified As Date) As clsDrPOSKitItem

            ' NewRow goes through NewRowFromBuilder, so this cast cannot fail for this table. The
            ' row stays detached until Rows.Add below, so filling it raises no row events.
            Dim rowclsDrPOSKitItem As clsDrPOSKitItem = CType(Me.NewRow, clsDrPOSKitItem)
            ' The array order must match the Columns.Add order in InitClass: element 0 goes to
            ' POSKitItemID, element 7 to POSKitItemQty and element 12 to POSKitItemModified.
            ' Swapping ProductCategoryID, ProductTypeID and ProductLocationID would store values
            ' in the wrong columns without any error, because all three are Integer.
            Dim columnValuesArray() As Object = New Object() {POSKitItemID, POSKitID, ProductCode, ProductCategoryID, ProductTypeID, ProductLocationID, ProductGrade, POSKitItemQty, POSKitItemTolerance, POSKitItmeAllowInterchange, POSKitItemIsActive, POSKitItemCreated, POSKitItemModified}
            ' Assigning ItemArray converts each value to its column's type. A value that does not
            ' convert throws here, before the row reaches the table.
            rowclsDrPOSKitItem.ItemArray = columnValuesArray
            ' Adding raises RowChanging and then RowChanged with DataRowAction.Add. These reach
            ' POSKitItemRowChanging and POSKitItemRowChanged through the overrides below.
            Me.Rows.Add(rowclsDrPOSKitItem)
            Return rowclsDrPOSKitItem
        End Function

        ''' <summary>
        ''' Returns a copy of the table's schema without its rows.
        ''' </summary>
        Public Overrides Function Clone() As System.Data.DataTable
            Dim cln As clsDtPOSKitItem = CType(MyBase.Clone, clsDtPOSKitItem)
            ' Points the copy's m_dc fields at the copy's own columns, so rows of the copy read
            ' the copy's columns rather than this table's.
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' The base cloning calls this to get an object of the derived type. The CType in Clone
        ''' depends on it returning a clsDtPOSKitItem.
        ''' </summary>
        Protected Overrides Function CreateInstance() As System.Data.DataTable
            Return New clsDtPOSKitItem()
        End Function

        ''' <summary>
        ''' Looks up each m_dc field in Columns by its field-name constant. A name with no matching
        ''' column yields Nothing, and the typed row members for that column then fail when used.
        ''' </summary>
        Friend Sub InitVars()
            Me.m_dcPOSKitItemID = MyBase.Columns(clsDbPOSKitItem.clsDtPOSKitItem.FieldNamePOSKitItemID)
            Me.m_dcPOSKitID = MyBase.Columns(clsDbPOSKitItem.clsDtPOSKitItem.FieldNamePOSKitID)
            Me.m_dcProductCode = MyBase.Columns(clsDbPOSKitItem.clsDtPOSKitItem.FieldNameProductCode)
            Me.m_dcProductCategoryID = MyBase.Columns(clsDbPOSKitItem.clsDtPOSKitItem.FieldNameProductCategoryID)
            Me.m_dcProductTypeID = MyBase.Columns(clsDbPOSKitItem.clsDtPOSKitItem.FieldNameProductTypeID)
            Me.m_dcProductLocationID = MyBase.Columns(clsDbPOSKitItem.clsDtPOSKitItem.FieldNameProductLocationID)
            Me.m_dcProductGrade = MyBase.Columns(clsDbPOSKitItem.clsDtPOSKitItem.FieldNameProductGrade)
            Me.m_dcPOSKitItemQty = MyBase.Columns(clsDbPOSKitItem.clsDtPOSKitItem.FieldNamePOSKitItemQty)
            Me.m_dcPOSKitItemTolerance = MyBase.Columns(clsDbPOSKitItem.clsDtPOSKitItem.FieldNamePOSKitItemTolerance)
            Me.m_dcPOSKitItmeAllowInterchange = MyBase.Columns(clsDbPOSKitItem.clsDtPOSKitItem.FieldNamePOSKitItmeAllowInterchange)
            Me.m_dcPOSKitItemIsActive = MyBase.Columns(clsDbPOSKitItem.clsDtPOSKitItem.FieldNamePOSKitItemIsActive)
            Me.m_dcPOSKitItemCreated = MyBase.Columns(clsDbPOSKitItem.clsDtPOSKitItem.FieldNamePOSKitItemCreated)
            Me.m_dcPOSKitItemModified = MyBase.Columns(clsDbPOSKitItem.clsDtPOSKitItem.FieldNamePOSKitItemModified)
        End Sub

        ''' <summary>
        ''' Creates the thirteen columns and keeps each one in its m_dc field. InitVars uses the
        ''' same field-name constants, so the two must stay in step. MappingType.Element makes each
        ''' column an XML element when the table is written as XML.
        ''' </summary>
        Private Sub InitClass()
            ' No DefaultValue is set here or on any later column, so a new row holds DBNull in
            ' every column until a value is assigned.
            Me.m_dcPOSKitItemID = New DataColumn(clsDbPOSKitItem.clsDtPOSKitItem.FieldNamePOSKitItemID, GetType(System.Guid), Nothing, System.Data.MappingType.Element)
            ' This is the only column that refuses DBNull. Every other column below allows it, and
            ' the row's IsNull and SetNull members handle those.
            Me.m_dcPOSKitItemID.AllowDBNull = False
            ' The Columns.Add order fixes the column ordinals that the ItemArray in
            ' AddPOSKitItemRow relies on.
            MyBase.Columns.Add(Me.m_dcPOSKitItemID)

            Me.m_dcPOSKitID = New DataColumn(clsDbPOSKitItem.clsDtPOSKitItem.FieldNamePOSKitID, GetType(System.Guid), Nothing, System.Data.MappingType.Element)
            ' Allowing DBNull means a row may hold no POSKitID. The row's POSKitID getter then
            ' throws StrongTypingException instead of returning Guid.Empty.
            Me.m_dcPOSKitID.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcPOSKitID)

            Me.m_dcProductCode = New DataColumn(clsDbPOSKitItem.clsDtPOSKitItem.FieldNameProductCode, GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcProductCode.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcProductCode)

            ' This column and the next two are all Integer, so a mix-up among them is never caught
            ' by type conversion.
            Me.m_dcProductCategoryID = New DataColumn(clsDbPOSKitItem.clsDtPOSKitItem.FieldNameProductCategoryID, GetType(Integer), Nothing, System.Data.MappingType.Element)
            Me.m_dcProductCategoryID.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcProductCategoryID)

            Me.m_dcProductTypeID = New DataColumn(clsDbPOSKitItem.clsDtPOSKitItem.FieldNameProductTypeID, GetType(Integer), Nothing, System.Data.MappingType.Element)
            Me.m_dcProductTypeID.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcProductTypeID)

            Me.m_dcProductLocationID = New DataColumn(clsDbPOSKitItem.clsDtPOSKitItem.FieldNameProductLocationID, GetType(Integer), Nothing, System.Data.MappingType.Element)
            Me.m_dcProductLocationID.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcProductLocationID)

            Me.m_dcProductGrade = New DataColumn(clsDbPOSKitItem.clsDtPOSKitItem.FieldNameProductGrade, GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcProductGrade.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcProductGrade)

            ' Quantity and tolerance are Decimal, so values keep exact decimal digits; for example
            ' 0.1 stays 0.1 rather than becoming a binary fraction.
            Me.m_dcPOSKitItemQty = New DataColumn(clsDbPOSKitItem.clsDtPOSKitItem.FieldNamePOSKitItemQty, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            Me.m_dcPOSKitItemQty.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcPOSKitItemQty)

            Me.m_dcPOSKitItemTolerance = New DataColumn(clsDbPOSKitItem.clsDtPOSKitItem.FieldNamePOSKitItemTolerance, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            Me.m_dcPOSKitItemTolerance.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcPOSKitItemTolerance)

            Me.m_dcPOSKitItmeAllowInterchange = New DataColumn(clsDbPOSKitItem.clsDtPOSKitItem.FieldNamePOSKitItmeAllowInterchange, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            Me.m_dcPOSKitItmeAllowInterchange.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcPOSKitItmeAllowInterchange)

            Me.m_dcPOSKitItemIsActive = New DataColumn(clsDbPOSKitItem.clsDtPOSKitItem.FieldNamePOSKitItemIsActive, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            Me.m_dcPOSKitItemIsActive.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcPOSKitItemIsActive)

            ' Created and Modified are DateTime columns. Nothing in this table fills them, so
            ' callers must supply both values.
            Me.m_dcPOSKitItemCreated = New DataColumn(clsDbPOSKitItem.clsDtPOSKitItem.FieldNamePOSKitItemCreated, GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            Me.m_dcPOSKitItemCreated.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcPOSKitItemCreated)

            Me.m_dcPOSKitItemModified = New DataColumn(clsDbPOSKitItem.clsDtPOSKitItem.FieldNamePOSKitItemModified, GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            Me.m_dcPOSKitItemModified.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcPOSKitItemModified)

        End Sub

        ''' <summary>
        ''' Returns a detached row with every column DBNull. It is not part of Rows until
        ''' AddPOSKitItemRow is called, and POSKitItemID must be set before that call.
        ''' </summary>
        Public Function NewPOSKitItemRow() As clsDrPOSKitItem
            Return CType(Me.NewRow, clsDrPOSKitItem)
        End Function

        ''' <summary>
        ''' NewRow calls this factory, which is what makes every row of this table a
        ''' clsDrPOSKitItem.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrPOSKitItem(builder)
        End Function

        ''' <summary>
        ''' Tells the base table which row type it holds, so the row arrays it creates are typed as
        ''' clsDrPOSKitItem.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrPOSKitItem)
        End Function

        ''' <summary>
        ''' The base handler runs first, so the untyped RowChanged event fires before the typed one.
        ''' The backing-field test skips building event args when no handler is attached. e.Row is
        ''' cast without a check because NewRowFromBuilder makes every row a clsDrPOSKitItem.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.POSKitItemRowChangedEvent) Is Nothing) Then
                RaiseEvent POSKitItemRowChanged(Me, New clsDtPOSKitItemRowChangeEventArgs(CType(e.Row, clsDrPOSKitItem), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Fires before a change is committed. The action is Add while Rows.Add attaches a row, and
        ''' Change while a property setter writes to an attached row.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.POSKitItemRowChangingEvent) Is Nothing) Then
                RaiseEvent POSKitItemRowChanging(Me, New clsDtPOSKitItemRowChangeEventArgs(CType(e.Row, clsDrPOSKitItem), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Fires after deletion, so reading the row's current values through the typed properties
        ''' can throw.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.POSKitItemRowDeletedEvent) Is Nothing) Then
                RaiseEvent POSKitItemRowDeleted(Me, New clsDtPOSKitItemRowChangeEventArgs(CType(e.Row, clsDrPOSKitItem), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Fires before deletion, while the row's values can still be read.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.POSKitItemRowDeletingEvent) Is Nothing) Then
                RaiseEvent POSKitItemRowDeleting(Me, New clsDtPOSKitItemRowChangeEventArgs(CType(e.Row, clsDrPOSKitItem), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Rows.Remove deletes the row and accepts that change at once. It leaves no Deleted row
        ''' behind for a later update pass to act on.
        ''' </summary>
        Public Sub RemovePOSKitItemRow(ByVal row As clsDrPOSKitItem)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Handler signature for the four typed row events; handlers receive the table as sender.
        ''' </summary>
        Public Delegate Sub POSKitItemRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPOSKitItemRowChangeEventArgs)

    End Class

    ''' <summary>
    ''' Typed row: each property reads or writes one column through the column objects of its owning
    ''' table.
    ''' </summary>
    Public Class clsDrPOSKitItem
        Inherits DataRow

        ''' <summary>
        ''' Set once in the constructor; every accessor goes through it to reach its column.
        ''' </summary>
        Private m_dtPOSKitItem As clsDtPOSKitItem

        ''' <summary>
        ''' Friend access keeps row creation on the table's NewRow path. Me.Table is already set by
        ''' the builder, so the cast yields this row's own table.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.m_dtPOSKitItem = CType(Me.Table, clsDtPOSKitItem)
        End Sub

        ''' <summary>
        ''' Unlike the other getters, this one has no StrongTypingException wrapper because the
        ''' column refuses DBNull. On a new row whose ID was never set, casting DBNull throws a
        ''' plain InvalidCastException.
        ''' </summary>
        Public Property POSKitItemID As System.Guid
            Get
                Dim returnValue As Object
                returnValue = Me(Me.m_dtPOSKitItem.POSKitItemIDColumn)
                ' If the indexer yields Nothing, CType(Nothing, Guid) returns Guid.Empty instead
                ' of throwing.
                If returnValue Is Nothing Then
                    Return CType(Nothing, System.Guid)
                Else
                    Return CType(returnValue, System.Guid)
                End If
            End Get
            Set(ByVal value As System.Guid)
                ' Writing to an attached row raises RowChanging and RowChanged with
                ' DataRowAction.Change.
                Me(Me.m_dtPOSKitItem.POSKitItemIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Reading DBNull makes the CType throw InvalidCastException, which is rethrown as
        ''' StrongTypingException with the original kept as the inner exception. Call IsPOSKitIDNull
        ''' first when the value may be missing.
        ''' </summary>
        Public Property POSKitID As System.Guid
            Get
                Try
                    Dim returnValue As Object
                    returnValue = Me(Me.m_dtPOSKitItem.POSKitIDColumn)
                    If returnValue Is Nothing Then
                        Return CType(Nothing, System.Guid)
                    Else
                        Return CType(returnValue, System.Guid)
                    End If
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POSKitID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As System.Guid)
                Me(Me.m_dtPOSKitItem.POSKitIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' True when the column holds DBNull, for example after SetPOSKitIDNull or on a fresh row
        ''' where it was never set.
        ''' </summary>
        Public Function IsPOSKitIDNull() As Boolean
            Return Me.IsNull(Me.m_dtPOSKitItem.POSKitIDColumn)
        End Function

        ''' <summary>
        ''' Storing DBNull is the only way to mark this Guid as missing. Assigning Nothing through
        ''' the property would store Guid.Empty instead.
        ''' </summary>
        Public Sub SetPOSKitIDNull()
            Me(Me.m_dtPOSKitItem.POSKitIDColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Same pattern for a String column: DBNull cannot convert to String, so a missing code
        ''' surfaces as StrongTypingException rather than Nothing.
        ''' </summary>
        Public Property ProductCode As String
            Get
                Try
                    Return CType(Me(Me.m_dtPOSKitItem.ProductCodeColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductCode' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtPOSKitItem.ProductCodeColumn) = value
            End Set
        End Property

        Public Function IsProductCodeNull() As Boolean
            Return Me.IsNull(Me.m_dtPOSKitItem.ProductCodeColumn)
        End Function

        Public Sub SetProductCodeNull()
            Me(Me.m_dtPOSKitItem.ProductCodeColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' A DBNull value throws StrongTypingException and is never read as 0, so zero and missing
        ''' stay distinct.
        ''' </summary>
        Public Property ProductCategoryID As Integer
            Get
                Try
                    Return CType(Me(Me.m_dtPOSKitItem.ProductCategoryIDColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductCategoryID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPOSKitItem.ProductCategoryIDColumn) = value
            End Set
        End Property

        Public Function IsProductCategoryIDNull() As Boolean
            Return Me.IsNull(Me.m_dtPOSKitItem.ProductCategoryIDColumn)
        End Function

        Public Sub SetProductCategoryIDNull()
            ' After this call, IsProductCategoryIDNull returns True and the getter throws until a
            ' value is set again.
            Me(Me.m_dtPOSKitItem.ProductCategoryIDColumn) = System.Convert.DBNull
        End Sub

        Public Property ProductTypeID As Integer
            Get
                Try
                    Return CType(Me(Me.m_dtPOSKitItem.ProductTypeIDColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductTypeID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPOSKitItem.ProductTypeIDColumn) = value
            End Set
        End Property

        Public Function IsProductTypeIDNull() As Boolean
            Return Me.IsNull(Me.m_dtPOSKitItem.ProductTypeIDColumn)
        End Function

        Public Sub SetProductTypeIDNull()
            Me(Me.m_dtPOSKitItem.ProductTypeIDColumn) = System.Convert.DBNull
        End Sub

        Public Property ProductLocationID As Integer
            Get
                Try
                    Return CType(Me(Me.m_dtPOSKitItem.ProductLocationIDColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductLocationID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPOSKitItem.ProductLocationIDColumn) = value
            End Set
        End Property

        Public Function IsProductLocationIDNull() As Boolean
            Return Me.IsNull(Me.m_dtPOSKitItem.ProductLocationIDColumn)
        End Function

        Public Sub SetProductLocationIDNull()
            Me(Me.m_dtPOSKitItem.ProductLocationIDColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Like ProductCode, a missing grade is reported by exception; test IsProductGradeNull
        ''' before reading.
        ''' </summary>
        Public Property ProductGrade As String
            Get
                Try
                    Return CType(Me(Me.m_dtPOSKitItem.ProductGradeColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductGrade' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtPOSKitItem.ProductGradeColumn) = value
            End Set
        End Property

        Public Function IsProductGradeNull() As Boolean
            Return Me.IsNull(Me.m_dtPOSKitItem.ProductGradeColumn)
        End Function

        Public Sub SetProductGradeNull()
            Me(Me.m_dtPOSKitItem.ProductGradeColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' If the quantity is set to 2.5 it reads back as exactly 2.5. If it holds DBNull the
        ''' getter throws rather than returning 0.
        ''' </summary>
        Public Property POSKitItemQty As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtPOSKitItem.POSKitItemQtyColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POSKitItemQty' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtPOSKitItem.POSKitItemQtyColumn) = value
            End Set
        End Property

        Public Function IsPOSKitItemQtyNull() As Boolean
            Return Me.IsNull(Me.m_dtPOSKitItem.POSKitItemQtyColumn)
        End Function

        Public Sub SetPOSKitItemQtyNull()
            Me(Me.m_dtPOSKitItem.POSKitItemQtyColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Tolerance follows the same rule: DBNull throws on read, and SetPOSKitItemToleranceNull
        ''' is the way to clear it.
        ''' </summary>
        Public Property POSKitItemTolerance As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtPOSKitItem.POSKitItemToleranceColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POSKitItemTolerance' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtPOSKitItem.POSKitItemToleranceColumn) = value
            End Set
        End Property

        Public Function IsPOSKitItemToleranceNull() As Boolean
            Return Me.IsNull(Me.m_dtPOSKitItem.POSKitItemToleranceColumn)
        End Function

        Public Sub SetPOSKitItemToleranceNull()
            Me(Me.m_dtPOSKitItem.POSKitItemToleranceColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' A DBNull value throws rather than reading as False. Use IsPOSKitItmeAllowInterchangeNull
        ''' to tell "not set" apart from False.
        ''' </summary>
        Public Property POSKitItmeAllowInterchange As Boolean
            Get
                Try
                    Return CType(Me(Me.m_dtPOSKitItem.POSKitItmeAllowInterchangeColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POSKitItmeAllowInterchange' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtPOSKitItem.POSKitItmeAllowInterchangeColumn) = value
            End Set
        End Property

        Public Function IsPOSKitItmeAllowInterchangeNull() As Boolean
            Return Me.IsNull(Me.m_dtPOSKitItem.POSKitItmeAllowInterchangeColumn)
        End Function

        Public Sub SetPOSKitItmeAllowInterchangeNull()
            Me(Me.m_dtPOSKitItem.POSKitItmeAllowInterchangeColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Same as above: an unset flag throws on read instead of counting as inactive.
        ''' </summary>
        Public Property POSKitItemIsActive As Boolean
            Get
                Try
                    Return CType(Me(Me.m_dtPOSKitItem.POSKitItemIsActiveColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POSKitItemIsActive' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtPOSKitItem.POSKitItemIsActiveColumn) = value
            End Set
        End Property

        Public Function IsPOSKitItemIsActiveNull() As Boolean
            Return Me.IsNull(Me.m_dtPOSKitItem.POSKitItemIsActiveColumn)
        End Function

        Public Sub SetPOSKitItemIsActiveNull()
            Me(Me.m_dtPOSKitItem.POSKitItemIsActiveColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' A missing date is reported by exception, not as Date.MinValue.
        ''' </summary>
        Public Property POSKitItemCreated As Date
            Get
                Try
                    Return CType(Me(Me.m_dtPOSKitItem.POSKitItemCreatedColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POSKitItemCreated' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Date)
                Me(Me.m_dtPOSKitItem.POSKitItemCreatedColumn) = value
            End Set
        End Property

        Public Function IsPOSKitItemCreatedNull() As Boolean
            Return Me.IsNull(Me.m_dtPOSKitItem.POSKitItemCreatedColumn)
        End Function

        Public Sub SetPOSKitItemCreatedNull()
            Me(Me.m_dtPOSKitItem.POSKitItemCreatedColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Like Created, this is only ever written by callers; nothing in the table updates it when
        ''' other columns change.
        ''' </summary>
        Public Property POSKitItemModified As Date
            Get
                Try
                    Return CType(Me(Me.m_dtPOSKitItem.POSKitItemModifiedColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POSKitItemModified' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Date)
                Me(Me.m_dtPOSKitItem.POSKitItemModifiedColumn) = value
            End Set
        End Property

        Public Function IsPOSKitItemModifiedNull() As Boolean
            Return Me.IsNull(Me.m_dtPOSKitItem.POSKitItemModifiedColumn)
        End Function

        Public Sub SetPOSKitItemModifiedNull()
            Me(Me.m_dtPOSKitItem.POSKitItemModifiedColumn) = System.Convert.DBNull
        End Sub

    End Class

    ''' <summary>
    ''' Carries the row and the action for the typed events. Both are fixed at construction and
    ''' exposed read-only.
    ''' </summary>
    Public Class clsDtPOSKitItemRowChangeEventArgs
        Inherits EventArgs

        Private eventRow As clsDrPOSKitItem
        Private eventAction As DataRowAction

        ''' <summary>
        ''' Stores the same row object the table holds, so changes a handler makes through Row
        ''' affect the table.
        ''' </summary>
        Public Sub New(ByVal row As clsDrPOSKitItem, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row As clsDrPOSKitItem
            Get
                Return Me.eventRow
            End Get
        End Property

        ''' <summary>
        ''' Shows which change fired the event, for example DataRowAction.Add from AddPOSKitItemRow
        ''' or Change from a property setter.
        ''' </summary>
        Public ReadOnly Property Action As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property

    End Class
End Class
