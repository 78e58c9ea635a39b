' Defines a strongly typed table, row and event-argument type for price-break records, nested in
' an outer class whose shared field-name constants name every column. The table builds its twelve
' columns in InitClass. Because it overrides NewRowFromBuilder and GetRowType, each row it creates
' is a clsDrPosPriceBreak that keeps a reference to its owning table, so row properties can index
' the table's column objects directly. Row-change notifications from the base DataTable are raised
' again as typed events carrying clsDtPosPriceBreakRowChangeEventArgs. Each nullable column pairs
' a typed property with IsXxxNull and SetXxxNull, and reading a null through the typed property
' throws StrongTypingException.
Partial Public NotInheritable Class clsDbPosPriceBreak

    Partial Public Class clsDtPosPriceBreak
        Inherits TypedTableBase(Of clsDrPosPriceBreak)

        ''' <summary>
        ''' Creates the columns in a fixed order, so column ordinals follow this sequence:
        ''' PriceBreakID is 0 and Active is 11. Only PriceBreakID, Name, AvailableDays and Active
        ''' reject DBNull. The other eight accept it, and they are exactly the columns whose row
        ''' properties come with IsXxxNull and SetXxxNull helpers. Every column maps to an XML
        ''' element.
        ''' </summary>
        Private Sub InitClass()
            ' The Guid key column has no default value, so a new row's PriceBreakID must be
            ' assigned before the row is added, or the non-null rule rejects it.
            m_dcPriceBreakID = New DataColumn(clsDbPosPriceBreak.FieldNamePriceBreakID, GetType(System.Guid), Nothing, System.Data.MappingType.Element)
            m_dcPriceBreakID.AllowDBNull = False
            Me.Columns.Add(m_dcPriceBreakID)
            m_dcName = New DataColumn(clsDbPosPriceBreak.FieldNameName, GetType(System.String), Nothing, System.Data.MappingType.Element)
            m_dcName.AllowDBNull = False
            Me.Columns.Add(m_dcName)
            m_dcCategoryID = New DataColumn(clsDbPosPriceBreak.FieldNameCategoryID, GetType(System.Int32), Nothing, System.Data.MappingType.Element)
            m_dcCategoryID.AllowDBNull = True
            Me.Columns.Add(m_dcCategoryID)
            m_dcTypeID = New DataColumn(clsDbPosPriceBreak.FieldNameTypeID, GetType(System.Int32), Nothing, System.Data.MappingType.Element)
            m_dcTypeID.AllowDBNull = True
            Me.Columns.Add(m_dcTypeID)
            m_dcLocationID = New DataColumn(clsDbPosPriceBreak.FieldNameLocationID, GetType(System.Int32), Nothing, System.Data.MappingType.Element)
            m_dcLocationID.AllowDBNull = True
            Me.Columns.Add(m_dcLocationID)
            m_dcGrade = New DataColumn(clsDbPosPriceBreak.FieldNameGrade, GetType(System.String), Nothing, System.Data.MappingType.Element)
            m_dcGrade.AllowDBNull = True
            Me.Columns.Add(m_dcGrade)
            m_dcPackage = New DataColumn(clsDbPosPriceBreak.FieldNamePackage, GetType(System.String), Nothing, System.Data.MappingType.Element)
            m_dcPackage.AllowDBNull = True
            Me.Columns.Add(m_dcPackage)
            m_dcShelfSize = New DataColumn(clsDbPosPriceBreak.FieldNameShelfSize, GetType(System.Int32), Nothing, System.Data.MappingType.Element)
            m_dcShelfSize.AllowDBNull = True
            Me.Columns.Add(m_dcShelfSize)
            m_dcStartDate = New DataColumn(clsDbPosPriceBreak.FieldNameStartDate, GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            m_dcStartDate.AllowDBNull = True
            Me.Columns.Add(m_dcStartDate)
            m_dcEndDate = New DataColumn(clsDbPosPriceBreak.FieldNameEndDate, GetType(System.DateTime), Nothing, System.Data.MappingType.Element)
            m_dcEndDate.AllowDBNull = True
            Me.Columns.Add(m_dcEndDate)
            ' AvailableDays is a non-null string, so a row needs a value here before it can be
            ' added, and the row offers no null helpers for it.
            m_dcAvailableDays = New DataColumn(clsDbPosPriceBreak.FieldNameAvailableDays, GetType(System.String), Nothing, System.Data.MappingType.Element)
            m_dcAvailableDays.AllowDBNull = False
            Me.Columns.Add(m_dcAvailableDays)
            ' Active is also non-null, so it has to be assigned explicitly before the row is
            ' added.
            m_dcActive = New DataColumn(clsDbPosPriceBreak.FieldNameActive, GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            m_dcActive.AllowDBNull = False
            Me.Columns.Add(m_dcActive)
        End Sub

        ''' <summary>
        ''' The row comes from NewRowFromBuilder below, so the cast to clsDrPosPriceBreak cannot
        ''' fail. The row stays detached until it is added to Rows.
        ''' </summary>
        Public Function NewPosPriceBreakRow() As clsDrPosPriceBreak
            Return CType(Me.NewRow, clsDrPosPriceBreak)
        End Function

        ''' <summary>
        ''' DataTable calls this whenever it needs a row object. Returning the typed row here is
        ''' what makes every row of this table a clsDrPosPriceBreak.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrPosPriceBreak(builder)
        End Function

        ''' <summary>
        ''' Tells the base table which row type to use when it creates row arrays, in step with
        ''' NewRowFromBuilder.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrPosPriceBreak)
        End Function

        ''' <summary>
        ''' Base handling runs first. The typed event is raised only when a handler is attached;
        ''' PosPriceBreakRowChangedEvent is the event's hidden backing field, so no event arguments
        ''' are allocated when nobody listens.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.PosPriceBreakRowChangedEvent) Is Nothing) Then
                RaiseEvent PosPriceBreakRowChanged(Me, New clsDtPosPriceBreakRowChangeEventArgs(CType(e.Row, clsDrPosPriceBreak), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Same pattern as OnRowChanged, but raised before the change is committed.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.PosPriceBreakRowChangingEvent) Is Nothing) Then
                RaiseEvent PosPriceBreakRowChanging(Me, New clsDtPosPriceBreakRowChangeEventArgs(CType(e.Row, clsDrPosPriceBreak), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Raised after a row is deleted. The row in the event is then in the Deleted state, so
        ''' reading its current values throws.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.PosPriceBreakRowDeletedEvent) Is Nothing) Then
                RaiseEvent PosPriceBreakRowDeleted(Me, New clsDtPosPriceBreakRowChangeEventArgs(CType(e.Row, clsDrPosPriceBreak), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Raised before deletion, while the row's values can still be read.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.PosPriceBreakRowDeletingEvent) Is Nothing) Then
                RaiseEvent PosPriceBreakRowDeleting(Me, New clsDtPosPriceBreakRowChangeEventArgs(CType(e.Row, clsDrPosPriceBreak), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Removes the row from the collection outright rather than marking it Deleted, so no
        ''' pending deletion is left for a later update.
        ''' </summary>
        Public Sub RemovePosPriceBreakRow(ByVal row As clsDrPosPriceBreak)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Handler signature for the four typed row events. A delegate of the same shape is also
        ''' declared on clsDsPosPriceBreak.
        ''' </summary>
        Public Delegate Sub PosPriceBreakRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPosPriceBreakRowChangeEventArgs)

    End Class

    ''' <summary>
    ''' Typed row whose properties read and write through the base indexer, using the column objects
    ''' of its owning table.
    ''' </summary>
    Public Class clsDrPosPriceBreak
        Inherits DataRow

        ''' <summary>
        ''' Set once in the constructor and used by every property to reach its column, so the row
        ''' must belong to a clsDtPosPriceBreak.
        ''' </summary>
        Private m_dtPosPriceBreak As clsDtPosPriceBreak

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            ' The builder supplies the table, so for rows made by NewRowFromBuilder this cast
            ' holds.
            Me.m_dtPosPriceBreak = CType(Me.Table, clsDtPosPriceBreak)
        End Sub

        ''' <summary>
        ''' The column is non-null, so there is no DBNull handling here. On a detached row whose
        ''' PriceBreakID was never set, the value is still DBNull and the CType raises
        ''' InvalidCastException.
        ''' </summary>
        Public Property PriceBreakID() As System.Guid
            Get
                Return CType(Me(Me.m_dtPosPriceBreak.PriceBreakIDColumn), System.Guid)
            End Get
            Set(ByVal value As System.Guid)
                Me(Me.m_dtPosPriceBreak.PriceBreakIDColumn) = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return CType(Me(Me.m_dtPosPriceBreak.NameColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtPosPriceBreak.NameColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' A DBNull value makes the CType throw InvalidCastException, which is rewrapped as
        ''' StrongTypingException, so callers should test IsCategoryIDNull first. TypeID, LocationID
        ''' and ShelfSize follow the same pattern.
        ''' </summary>
        Public Property CategoryID() As Integer
            Get
                Try
                    Return CType(Me(Me.m_dtPosPriceBreak.CategoryIDColumn), System.Int32)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'CategoryID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPosPriceBreak.CategoryIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Lets callers test for DBNull without triggering the exception in the CategoryID getter.
        ''' </summary>
        Public Function IsCategoryIDNull() As Boolean
            Return Me.IsNull(Me.m_dtPosPriceBreak.CategoryIDColumn)
        End Function

        ''' <summary>
        ''' Assigns DBNull explicitly. Setting the property to 0 would store the number 0, not a
        ''' null.
        ''' </summary>
        Public Sub SetCategoryIDNull()
            Me(Me.m_dtPosPriceBreak.CategoryIDColumn) = System.Convert.DBNull
        End Sub

        Public Property TypeID() As Integer
            Get
                Try
                    Return CType(Me(Me.m_dtPosPriceBreak.TypeIDColumn), System.Int32)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'TypeID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPosPriceBreak.TypeIDColumn) = value
            End Set
        End Property

        Public Function IsTypeIDNull() As Boolean
            Return Me.IsNull(Me.m_dtPosPriceBreak.TypeIDColumn)
        End Function

        Public Sub SetTypeIDNull()
            Me(Me.m_dtPosPriceBreak.TypeIDColumn) = System.Convert.DBNull
        End Sub

        Public Property LocationID() As Integer
            Get
                Try
                    Return CType(Me(Me.m_dtPosPriceBreak.LocationIDColumn), System.Int32)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'LocationID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPosPriceBreak.LocationIDColumn) = value
            End Set
        End Property

        Public Function IsLocationIDNull() As Boolean
            Return Me.IsNull(Me.m_dtPosPriceBreak.LocationIDColumn)
        End Function

        Public Sub SetLocationIDNull()
            Me(Me.m_dtPosPriceBreak.LocationIDColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' For strings a DBNull value also fails the cast, so Grade throws StrongTypingException
        ''' rather than returning Nothing or an empty string; check IsGradeNull first. Package
        ''' behaves the same way.
        ''' </summary>
        Public Property Grade() As String
            Get
                Try
                    Return CType(Me(Me.m_dtPosPriceBreak.GradeColumn), System.String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'Grade' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtPosPriceBreak.GradeColumn) = value
            End Set
        End Property

        Public Function IsGradeNull() As Boolean
            Return Me.IsNull(Me.m_dtPosPriceBreak.GradeColumn)
        End Function

        Public Sub SetGradeNull()
            Me(Me.m_dtPosPriceBreak.GradeColumn) = System.Convert.DBNull
        End Sub

        Public Property Package() As String
            Get
                Try
                    Return CType(Me(Me.m_dtPosPriceBreak.PackageColumn), System.String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'Package' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtPosPriceBreak.PackageColumn) = value
            End Set
        End Property

        Public Function IsPackageNull() As Boolean
            Return Me.IsNull(Me.m_dtPosPriceBreak.PackageColumn)
        End Function

        Public Sub SetPackageNull()
            Me(Me.m_dtPosPriceBreak.PackageColumn) = System.Convert.DBNull
        End Sub

        Public Property ShelfSize() As Integer
            Get
                Try
                    Return CType(Me(Me.m_dtPosPriceBreak.ShelfSizeColumn), System.Int32)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ShelfSize' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPosPriceBreak.ShelfSizeColumn) = value
            End Set
        End Property

        Public Function IsShelfSizeNull() As Boolean
            Return Me.IsNull(Me.m_dtPosPriceBreak.ShelfSizeColumn)
        End Function

        Public Sub SetShelfSizeNull()
            Me(Me.m_dtPosPriceBreak.ShelfSizeColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' StartDate and EndDate are nullable independently of each other, and a DBNull in either
        ''' makes its getter throw StrongTypingException.
        ''' </summary>
        Public Property StartDate() As Date
            Get
                Try
                    Return CType(Me(Me.m_dtPosPriceBreak.StartDateColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'StartDate' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Date)
                Me(Me.m_dtPosPriceBreak.StartDateColumn) = value
            End Set
        End Property

        Public Function IsStartDateNull() As Boolean
            Return Me.IsNull(Me.m_dtPosPriceBreak.StartDateColumn)
        End Function

        Public Sub SetStartDateNull()
            Me(Me.m_dtPosPriceBreak.StartDateColumn) = System.Convert.DBNull
        End Sub

        Public Property EndDate() As Date
            Get
                Try
                    Return CType(Me(Me.m_dtPosPriceBreak.EndDateColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'EndDate' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Date)
                Me(Me.m_dtPosPriceBreak.EndDateColumn) = value
            End Set
        End Property

        Public Function IsEndDateNull() As Boolean
            Return Me.IsNull(Me.m_dtPosPriceBreak.EndDateColumn)
        End Function

        Public Sub SetEndDateNull()
            Me(Me.m_dtPosPriceBreak.EndDateColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' There is no try/catch because the column rejects DBNull once the row is in the table. A
        ''' detached new row that was never assigned still holds DBNull, and the cast would throw
        ''' InvalidCastException.
        ''' </summary>
        Public Property AvailableDays() As String
            Get
                Return CType(Me(Me.m_dtPosPriceBreak.AvailableDaysColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtPosPriceBreak.AvailableDaysColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Non-null Boolean column, with the same reasoning as AvailableDays.
        ''' </summary>
        Public Property Active() As Boolean
            Get
                Return CType(Me(Me.m_dtPosPriceBreak.ActiveColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtPosPriceBreak.ActiveColumn) = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Carrier for the typed row events. The constructor captures the row and its DataRowAction,
    ''' and the read-only properties expose them unchanged.
    ''' </summary>
    Public Class clsDtPosPriceBreakRowChangeEventArgs
        Inherits EventArgs

        Private eventRow As clsDrPosPriceBreak
        Private eventAction As DataRowAction

        Public Sub New(ByVal row As clsDrPosPriceBreak, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrPosPriceBreak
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
