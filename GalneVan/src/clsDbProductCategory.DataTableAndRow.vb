' Holds a strongly typed product category table, its typed row class and the event-argument class
' for row events. The table builds nine columns in InitClass and creates every row as a
' clsDrProductCategory through NewRowFromBuilder. It also re-raises the DataTable change and
' delete notifications as typed events that carry that row. Each row keeps a reference to its
' owning table and reads and writes values through that table's column objects. Nullable columns
' get an Is...Null and Set...Null pair, and their getters turn a DBNull cast failure into a
' StrongTypingException.
Partial Public NotInheritable Class clsDbProductCategory

#Region " Partial Class clsDtProductCategory "

    Partial Public Class clsDtProductCategory
        Inherits TypedTableBase(Of clsDrProductCategory)

        ''' <summary>
        ''' Columns are added in this order, so their ordinals run from 0 (fldProductCategoryID) to
        ''' 8 (fldProductCategoryGroup). Names come from shared constants on the outer class, so
        ''' changing a constant renames the column and whatever maps data by that name.
        ''' MappingType.Element makes each value a child element when the table is written as XML.
        ''' </summary>
        Private Sub InitClass()

            ' fldProductCategoryID 
            Me.m_dcfldProductCategoryID = New DataColumn(clsDbProductCategory.FieldNamefldProductCategoryID, GetType(Long), Nothing, System.Data.MappingType.Element)
            ' The first three columns reject DBNull. A new row holds DBNull in columns with no
            ' default, so these three must be assigned before the row is added to Rows, or the add
            ' fails.
            Me.m_dcfldProductCategoryID.AllowDBNull = False
            Me.Columns.Add(m_dcfldProductCategoryID)

            ' fldProductCategoryDescription 
            Me.m_dcfldProductCategoryDescription = New DataColumn(clsDbProductCategory.FieldNamefldProductCategoryDescription, GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldProductCategoryDescription.AllowDBNull = False
            Me.Columns.Add(m_dcfldProductCategoryDescription)

            ' fldProductCategoryActive 
            Me.m_dcfldProductCategoryActive = New DataColumn(clsDbProductCategory.FieldNamefldProductCategoryActive, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldProductCategoryActive.AllowDBNull = False
            Me.Columns.Add(m_dcfldProductCategoryActive)

            ' ProductCategoryForeColor 
            Me.m_dcProductCategoryForeColor = New DataColumn(clsDbProductCategory.FieldNameProductCategoryForeColor, GetType(String), Nothing, System.Data.MappingType.Element)
            ' This column and the five after it allow DBNull, and each has an Is...Null /
            ' Set...Null pair on the row class.
            Me.m_dcProductCategoryForeColor.AllowDBNull = True
            Me.Columns.Add(m_dcProductCategoryForeColor)

            ' ProductCategoryBackColor 
            Me.m_dcProductCategoryBackColor = New DataColumn(clsDbProductCategory.FieldNameProductCategoryBackColor, GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcProductCategoryBackColor.AllowDBNull = True
            Me.Columns.Add(m_dcProductCategoryBackColor)

            ' ProductCategorySortOrder 
            Me.m_dcProductCategorySortOrder = New DataColumn(clsDbProductCategory.FieldNameProductCategorySortOrder, GetType(Integer), Nothing, System.Data.MappingType.Element)
            Me.m_dcProductCategorySortOrder.AllowDBNull = True
            Me.Columns.Add(m_dcProductCategorySortOrder)

            ' ProductCategoryDescription 
            Me.m_dcProductCategoryDescription = New DataColumn(clsDbProductCategory.FieldNameProductCategoryDescription, GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcProductCategoryDescription.AllowDBNull = True
            Me.Columns.Add(m_dcProductCategoryDescription)

            ' ProductID 
            Me.m_dcProductID = New DataColumn(clsDbProductCategory.FieldNameProductID, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            Me.m_dcProductID.AllowDBNull = True
            Me.Columns.Add(m_dcProductID)

            ' ProductCategoryActive 
            Me.m_dcProductCategoryActive = New DataColumn(clsDbProductCategory.FieldNameProductCategoryActive, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            Me.m_dcProductCategoryActive.AllowDBNull = True
            Me.Columns.Add(m_dcProductCategoryActive)

            ' fldProductCategoryGroup 
            Me.m_dcfldProductCategoryGroup = New DataColumn(clsDbProductCategory.FieldNamefldProductCategoryGroup, GetType(Integer), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldProductCategoryGroup.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductCategoryGroup)

        End Sub

        '
        ' Methods
        '
        Public Function NewProductCategoryRow() As clsDrProductCategory

            ' NewRow creates the row through NewRowFromBuilder, so this cast cannot fail. The row
            ' is detached until it is passed to Rows.Add.
            Return CType(Me.NewRow, clsDrProductCategory)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow

            ' The DataTable calls this for every row it creates, including rows made while loading
            ' or merging data, so every row in this table is a clsDrProductCategory.
            Return New clsDrProductCategory(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type

            ' Reports the typed row class to the DataTable, which uses it for example as the
            ' element type of the arrays returned by Select.
            Return GetType(clsDrProductCategory)
        End Function

        Protected Overrides Sub OnRowChanged(ByVal e As System.Data.DataRowChangeEventArgs)
            ' The base call runs first, so plain RowChanged handlers see the change before the
            ' typed ProductCategoryRowChanged handlers.
            MyBase.OnRowChanged(e)

            ' The cast always holds because NewRowFromBuilder is the only row factory. RaiseEvent
            ' with no subscribers does nothing.
            RaiseEvent ProductCategoryRowChanged(Me, New clsDtProductCategoryRowChangeEventArgs(CType(e.Row, clsDrProductCategory), e.Action))
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)

            ' If a RowChanging handler reached by the base call throws, the change is cancelled
            ' and this typed event is not raised.
            RaiseEvent ProductCategoryRowChanging(Me, New clsDtProductCategoryRowChangeEventArgs(CType(e.Row, clsDrProductCategory), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)

            ' By now the row is in the Deleted state, and reading its current values through the
            ' typed properties throws, so handlers should use e.Action and the row's state rather
            ' than its column values.
            RaiseEvent ProductCategoryRowDeleted(Me, New clsDtProductCategoryRowChangeEventArgs(CType(e.Row, clsDrProductCategory), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)

            ' Raised before the deletion takes effect, so handlers here can still read the row's
            ' values.
            RaiseEvent ProductCategoryRowDeleting(Me, New clsDtProductCategoryRowChangeEventArgs(CType(e.Row, clsDrProductCategory), e.Action))
        End Sub

        Public Sub RemoveProductCategoryRow(ByVal row As clsDrProductCategory)

            ' Rows.Remove takes the row out of the collection instead of marking it Deleted, so a
            ' data adapter will send no delete for it. Call Delete on the row when the removal
            ' must reach the database.
            Me.Rows.Remove(row)
        End Sub

        '
        ' Events Signatures
        '

        Public Delegate Sub ProductCategoryRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtProductCategoryRowChangeEventArgs)

    End Class

#End Region

#Region " Class clsDrProductCategory "

    ''' <summary>
    ''' The constructor is Friend, so outside code gets rows only from the table, through
    ''' NewProductCategoryRow or NewRow.
    ''' </summary>
    Public Class clsDrProductCategory
        Inherits DataRow

        ''' <summary>
        ''' Set once in the constructor so that each property can reach its DataColumn object
        ''' directly instead of looking the column up by name.
        ''' </summary>
        Private m_dtProductCategory As clsDtProductCategory

        '
        ' Constructor
        '
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)

            ' If the builder belongs to a table that is not a clsDtProductCategory, this cast
            ' throws and the row is never created.
            Me.m_dtProductCategory = CType(Me.Table, clsDtProductCategory)
        End Sub

        '
        ' fldProductCategoryID 
        '
        Public Property fldProductCategoryID() As Long
            Get
                ' No Try here because the column disallows DBNull. On a fresh row that has not
                ' been assigned yet, CType on DBNull still throws a plain InvalidCastException.
                Return CType(Me(Me.m_dtProductCategory.fldProductCategoryIDColumn), Long)
            End Get
            Set(ByVal Value As Long)
                ' Setting a value on a row that is in the table raises RowChanging and RowChanged
                ' with the Change action, and so the typed events as well.
                Me(Me.m_dtProductCategory.fldProductCategoryIDColumn) = Value
            End Set
        End Property

        '
        ' fldProductCategoryDescription 
        '
        Public Property fldProductCategoryDescription() As String
            Get
                Return CType(Me(Me.m_dtProductCategory.fldProductCategoryDescriptionColumn), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.m_dtProductCategory.fldProductCategoryDescriptionColumn) = Value
            End Set
        End Property

        '
        ' fldProductCategoryActive 
        '
        Public Property fldProductCategoryActive() As Boolean
            Get
                ' fldProductCategoryActive is non-nullable and separate from the nullable
                ' ProductCategoryActive column further down.
                Return CType(Me(Me.m_dtProductCategory.fldProductCategoryActiveColumn), Boolean)
            End Get
            Set(ByVal Value As Boolean)
                Me(Me.m_dtProductCategory.fldProductCategoryActiveColumn) = Value
            End Set
        End Property

        '
        ' ProductCategoryForeColor 
        '
        Public Property ProductCategoryForeColor() As String
            Get
                ' If the cell holds DBNull, CType to String throws InvalidCastException, which is
                ' rewrapped with the original as its inner exception. Call
                ' IsProductCategoryForeColorNull first to avoid the exception.
                Try
                    Return CType(Me(Me.m_dtProductCategory.ProductCategoryForeColorColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductCategoryForeColor' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.m_dtProductCategory.ProductCategoryForeColorColumn) = Value
            End Set
        End Property

        Public Function IsProductCategoryForeColorNull() As Boolean

            ' Checks the cell through the cached column object, so it never fails on a name
            ' lookup.
            Return Me.IsNull(Me.m_dtProductCategory.ProductCategoryForeColorColumn)
        End Function

        Public Sub SetProductCategoryForeColorNull()

            ' System.Convert.DBNull is DBNull.Value. On a row in the table, this assignment raises
            ' the same change events as an ordinary set.
            Me(Me.m_dtProductCategory.ProductCategoryForeColorColumn) = System.Convert.DBNull
        End Sub

        '
        ' ProductCategoryBackColor 
        '
        Public Property ProductCategoryBackColor() As String
            Get
                Try
                    Return CType(Me(Me.m_dtProductCategory.ProductCategoryBackColorColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductCategoryBackColor' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.m_dtProductCategory.ProductCategoryBackColorColumn) = Value
            End Set
        End Property

        Public Function IsProductCategoryBackColorNull() As Boolean

            Return Me.IsNull(Me.m_dtProductCategory.ProductCategoryBackColorColumn)
        End Function

        Public Sub SetProductCategoryBackColorNull()

            Me(Me.m_dtProductCategory.ProductCategoryBackColorColumn) = System.Convert.DBNull
        End Sub

        '
        ' ProductCategorySortOrder 
        '
        Public Property ProductCategorySortOrder() As Integer
            Get
                Try
                    ' A DBNull sort order cannot become an Integer, so rows without a sort order
                    ' throw here. Callers that sort by this column must test
                    ' IsProductCategorySortOrderNull first or supply their own fallback.
                    Return CType(Me(Me.m_dtProductCategory.ProductCategorySortOrderColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductCategorySortOrder' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Integer)
                Me(Me.m_dtProductCategory.ProductCategorySortOrderColumn) = Value
            End Set
        End Property

        Public Function IsProductCategorySortOrderNull() As Boolean

            Return Me.IsNull(Me.m_dtProductCategory.ProductCategorySortOrderColumn)
        End Function

        Public Sub SetProductCategorySortOrderNull()

            Me(Me.m_dtProductCategory.ProductCategorySortOrderColumn) = System.Convert.DBNull
        End Sub

        '
        ' ProductCategoryDescription 
        '
        Public Property ProductCategoryDescription() As String
            Get
                Try
                    Return CType(Me(Me.m_dtProductCategory.ProductCategoryDescriptionColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductCategoryDescription' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.m_dtProductCategory.ProductCategoryDescriptionColumn) = Value
            End Set
        End Property

        Public Function IsProductCategoryDescriptionNull() As Boolean

            Return Me.IsNull(Me.m_dtProductCategory.ProductCategoryDescriptionColumn)
        End Function

        Public Sub SetProductCategoryDescriptionNull()

            Me(Me.m_dtProductCategory.ProductCategoryDescriptionColumn) = System.Convert.DBNull
        End Sub

        '
        ' ProductID 
        '
        Public Property ProductID() As Decimal
            Get
                Try
                    ' ProductID is stored as Decimal, not Long like fldProductCategoryID, so
                    ' comparisons between the two need a conversion.
                    Return CType(Me(Me.m_dtProductCategory.ProductIDColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Decimal)
                Me(Me.m_dtProductCategory.ProductIDColumn) = Value
            End Set
        End Property

        Public Function IsProductIDNull() As Boolean

            Return Me.IsNull(Me.m_dtProductCategory.ProductIDColumn)
        End Function

        Public Sub SetProductIDNull()

            Me(Me.m_dtProductCategory.ProductIDColumn) = System.Convert.DBNull
        End Sub

        '
        ' ProductCategoryActive 
        '
        Public Property ProductCategoryActive() As Boolean
            Get
                Try
                    ' Because the column is nullable, this flag has three states: True, False, or
                    ' DBNull. The DBNull case throws here, so use IsProductCategoryActiveNull to
                    ' tell it apart.
                    Return CType(Me(Me.m_dtProductCategory.ProductCategoryActiveColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductCategoryActive' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Boolean)
                Me(Me.m_dtProductCategory.ProductCategoryActiveColumn) = Value
            End Set
        End Property

        Public Function IsProductCategoryActiveNull() As Boolean

            Return Me.IsNull(Me.m_dtProductCategory.ProductCategoryActiveColumn)
        End Function

        Public Sub SetProductCategoryActiveNull()

            Me(Me.m_dtProductCategory.ProductCategoryActiveColumn) = System.Convert.DBNull
        End Sub

        '
        ' fldProductCategoryGroup 
        '
        Public Property fldProductCategoryGroup() As Integer
            Get
                Try
                    ' The group is optional. A DBNull group fails the Integer cast and comes back
                    ' as a StrongTypingException.
                    Return CType(Me(Me.m_dtProductCategory.fldProductCategoryGroupColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductCategoryGroup' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Integer)
                Me(Me.m_dtProductCategory.fldProductCategoryGroupColumn) = Value
            End Set
        End Property

        Public Function IsfldProductCategoryGroupNull() As Boolean

            ' Use this before reading fldProductCategoryGroup whenever a row may have been stored
            ' without a group.
            Return Me.IsNull(Me.m_dtProductCategory.fldProductCategoryGroupColumn)
        End Function

        Public Sub SetfldProductCategoryGroupNull()

            ' Clears the group back to DBNull. Assigning 0 instead would store a real value of
            ' zero.
            Me(Me.m_dtProductCategory.fldProductCategoryGroupColumn) = System.Convert.DBNull
        End Sub
    End Class

#End Region

#Region " Class clsDtProductCategoryRowChangeEventArgs "

    ''' <summary>
    ''' Carries the typed row and the DataRowAction to the typed table events, such as Add, Change
    ''' or Delete. Both values are fixed at construction.
    ''' </summary>
    Public Class clsDtProductCategoryRowChangeEventArgs
        Inherits EventArgs

        Private eventRow As clsDrProductCategory
        Private eventAction As DataRowAction

        Public Sub New(ByVal row As clsDrProductCategory, ByVal action As DataRowAction)
            MyBase.New()

            ' Stores a reference to the row, so a handler that reads the row later sees its values
            ' at that time.
            eventRow = row
            eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrProductCategory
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

#End Region

End Class
