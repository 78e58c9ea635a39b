Imports System.Runtime.Serialization

Partial Public NotInheritable Class clsDbDiscountType

#Region "Data Parameters"

    ''' <summary>
    ''' Returns "@fldDiscountTypeID" parameter for SQL queries
    ''' </summary>
    ''' <param name="lngfldDiscountTypeID">value to be set for the parameter</param>
    ''' <returns>[SqlParameter]</returns>
    Friend Shared Function ParamfldDiscountTypeID( _
        ByVal lngfldDiscountTypeID As Long) As SqlClient.SqlParameter

        ' BigInt matches the 64-bit Long.
        Return New SqlClient.SqlParameter With _
            {.ParameterName = "@fldDiscountTypeID", _
            .SqlDbType = SqlDbType.BigInt, _
            .Value = lngfldDiscountTypeID}

    End Function

    ''' <summary>
    ''' Returns "@fldDiscountTypeDescription" parameter for SQL queries
    ''' </summary>
    ''' <param name="strfldDiscountTypeDescription">value to be set for the parameter</param>
    ''' <returns>[SqlParameter]</returns>
    Friend Shared Function ParamfldDiscountTypeDescription( _
        ByVal strfldDiscountTypeDescription As String) As SqlClient.SqlParameter

        Return New SqlClient.SqlParameter With _
            {.ParameterName = "@fldDiscountTypeDescription", _
            .SqlDbType = SqlDbType.VarChar, _
            .Value = strfldDiscountTypeDescription}

    End Function

    ''' <summary>
    ''' Returns "@fldDiscountTypeDescription" parameter for SQL Like Queries
    ''' </summary>
    ''' <param name="strfldDiscountTypeDescription">value to be set for the parameter</param>
    ''' <returns>[SqlParameter]</returns>
    Friend Shared Function LikeParamfldDiscountTypeDescription( _
        ByVal strfldDiscountTypeDescription As String) As SqlClient.SqlParameter

        ' Wraps the text in % so LIKE matches it anywhere, and escapes a typed [, % or _ by
        ' bracketing it so it matches literally rather than as a wildcard or class. For example,
        ' "10%" becomes "%10[%]%". The argument must not be Nothing, since Replace is called on it.
        Return New SqlClient.SqlParameter With _
            {.ParameterName = "@fldDiscountTypeDescription", _
            .SqlDbType = SqlDbType.VarChar, _
            .Value = "%" & strfldDiscountTypeDescription.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}

    End Function
    ''' <summary>
    ''' Returns "@fldDiscountTypeActive" parameter for SQL queries
    ''' </summary>
    ''' <param name="blnfldDiscountTypeActive">value to be set for the parameter</param>
    ''' <returns>[SqlParameter]</returns>
    Friend Shared Function ParamfldDiscountTypeActive( _
        ByVal blnfldDiscountTypeActive As Boolean) As SqlClient.SqlParameter

        Return New SqlClient.SqlParameter With _
            {.ParameterName = "@fldDiscountTypeActive", _
            .SqlDbType = SqlDbType.Bit, _
            .Value = blnfldDiscountTypeActive}

    End Function

    ''' <summary>
    ''' Returns "@fldDiscountTypePercentage" parameter for SQL queries
    ''' </summary>
    ''' <param name="decfldDiscountTypePercentage">value to be set for the parameter</param>
    ''' <returns>[SqlParameter]</returns>
    Friend Shared Function ParamfldDiscountTypePercentage( _
        ByVal decfldDiscountTypePercentage As Decimal?) As SqlClient.SqlParameter

        ' Nothing is sent as DBNull.Value so the database receives NULL. CObj gives both branches
        ' of If the type Object.
        Return New SqlClient.SqlParameter With _
            {.ParameterName = "@fldDiscountTypePercentage", _
            .SqlDbType = SqlDbType.Money, _
            .Value = If(decfldDiscountTypePercentage Is Nothing, DBNull.Value, CObj(decfldDiscountTypePercentage))}

    End Function
    ''' <summary>
    ''' Returns "@DiscountTypeManagerOnly" parameter for SQL queries
    ''' </summary>
    ''' <param name="blnDiscountTypeManagerOnly">value to be set for the parameter</param>
    ''' <returns>[SqlParameter]</returns>
    Friend Shared Function ParamDiscountTypeManagerOnly( _
        ByVal blnDiscountTypeManagerOnly As Boolean?) As SqlClient.SqlParameter

        ' Nothing becomes DBNull.Value so the database receives NULL rather than false.
        Return New SqlClient.SqlParameter With _
            {.ParameterName = "@DiscountTypeManagerOnly", _
            .SqlDbType = SqlDbType.Bit, _
            .Value = If(blnDiscountTypeManagerOnly Is Nothing, DBNull.Value, CObj(blnDiscountTypeManagerOnly))}

    End Function

#End Region

#Region "Strong Typed Data Table"

    ''' <summary>
    ''' dtDiscountType data table
    ''' </summary>
    Public Class clsDtDiscountType
        Inherits TypedTableBase(Of clsDrDiscountType)

        Private m_dcfldDiscountTypeID As DataColumn
        Private m_dcfldDiscountTypeDescription As DataColumn
        Private m_dcfldDiscountTypeActive As DataColumn
        Private m_dcfldDiscountTypePercentage As DataColumn
        Private m_dcDiscountTypeManagerOnly As DataColumn

        ''' <summary>
        ''' Default constructor
        ''' </summary>
        Public Sub New()

            MyBase.New()
            TableName = "DiscountType"
            ' BeginInit and EndInit wrap the schema build so the columns are added as one
            ' initialization.
            BeginInit()
            Me.InitClass()
            EndInit()

        End Sub
        ''' <summary>
        ''' Create a new data table by using an existing data table
        ''' </summary>
        ''' <param name="table">this new data table is crated with same schema as the source data table</param>
        Friend Sub New(ByVal table As DataTable)

            ' Copies table-level settings only; no columns are added here. The source table must
            ' belong to a DataSet, because its settings are read. Each setting is copied only when
            ' it differs from the DataSet's, so otherwise it keeps following the DataSet.
            MyBase.New()
            TableName = table.TableName
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then CaseSensitive = table.CaseSensitive
            ' Locales are compared by culture name.
            If table.Locale.ToString <> table.DataSet.Locale.ToString Then Locale = table.Locale
            If table.Namespace <> table.DataSet.Namespace Then Me.Namespace = table.Namespace
            Prefix = table.Prefix
            MinimumCapacity = table.MinimumCapacity

        End Sub
        ''' <summary>
        ''' Constructor for serialisation 
        ''' </summary>
        ''' <param name="info">serialisation info</param>
        ''' <param name="context">streaming context</param>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            ' The base constructor restores the serialized columns. InitVars binds the fields to
            ' them instead of InitClass adding a second set.
            MyBase.New(info, context)
            InitVars()

        End Sub
        ''' <summary>
        ''' "fldDiscountTypeID" data column
        ''' </summary>
        ''' <returns>[DataColumn]</returns>
        Public ReadOnly Property fldDiscountTypeIDColumn() As DataColumn

            Get

                Return m_dcfldDiscountTypeID

            End Get

        End Property

        ''' <summary>
        ''' "fldDiscountTypeDescription" data column
        ''' </summary>
        ''' <returns>[DataColumn]</returns>
        Public ReadOnly Property fldDiscountTypeDescriptionColumn() As DataColumn

            Get

                Return m_dcfldDiscountTypeDescription

            End Get

        End Property
        ''' <summary>
        ''' "fldDiscountTypeActive" data column
        ''' </summary>
        ''' <returns>[DataColumn]</returns>
        Public ReadOnly Property fldDiscountTypeActiveColumn() As DataColumn

            Get

                Return m_dcfldDiscountTypeActive

            End Get

        End Property

        ''' <summary>
        ''' "fldDiscountTypePercentage" data column
        ''' </summary>
        ''' <returns>[DataColumn]</returns>
        Public ReadOnly Property fldDiscountTypePercentageColumn() As DataColumn

            Get

                Return m_dcfldDiscountTypePercentage

            End Get

        End Property
        ''' <summary>
        ''' "DiscountTypeManagerOnly" data column
        ''' </summary>
        ''' <returns>[DataColumn]</returns>
        Public ReadOnly Property DiscountTypeManagerOnlyColumn() As DataColumn

            Get

                Return m_dcDiscountTypeManagerOnly

            End Get

        End Property
        ''' <summary>
        ''' Returns the number of rows in the datatable
        ''' </summary>
        ''' <returns>[Integer]</returns>
        Public ReadOnly Property Count() As Integer

            Get

                ' Includes rows marked Deleted until their changes are accepted.
                Return Rows.Count

            End Get

        End Property

        ''' <summary>
        ''' Returns a data table data row by index
        ''' </summary>
        ''' <param name="index">index of the data row to be returned</param>
        ''' <returns>[clsDrDiscountType] data row</returns>
        Public Default ReadOnly Property Item( _
            ByVal index As Integer) As clsDrDiscountType

            Get

                ' Throws if the index is outside 0 to Count - 1.
                Return DirectCast(Rows(index), clsDrDiscountType)

            End Get

        End Property

        Public Delegate Sub DiscountTypeRowChangeEventHandler( _
            ByVal sender As Object, _
            ByVal e As clsDtDiscountTypeRowChangeEventArgs)

        Public Event DiscountTypeRowChanging As DiscountTypeRowChangeEventHandler
        Public Event DiscountTypeRowChanged As DiscountTypeRowChangeEventHandler
        Public Event DiscountTypeRowDeleting As DiscountTypeRowChangeEventHandler
        Public Event DiscountTypeRowDeleted As DiscountTypeRowChangeEventHandler

        ''' <summary>
        ''' Adds a new data row to the data table
        ''' </summary>
        ''' <param name="row">new data row to be added</param>
        Public Sub AddDiscountTypeRow(ByVal row As clsDrDiscountType)

            Rows.Add(row)

        End Sub
        ''' <summary>
        ''' Creates and add new data row to the data table with specified parameter values
        ''' </summary>
        ''' <returns>[clsDrDiscountType] data row</returns>
        Public Function AddDiscountTypeRow( _
            ByVal fldDiscountTypeID As Long, _
            ByVal fldDiscountTypeDescription As String, _
            ByVal fldDiscountTypeActive As Boolean, _
            ByVal fldDiscountTypePercentage As Decimal, _
            ByVal DiscountTypeManagerOnly As Boolean) As clsDrDiscountType

            Dim rowDiscountType As clsDrDiscountType = DirectCast(NewRow, clsDrDiscountType)
            ' The value order must match the column order added in InitClass: ID, Description,
            ' Active, Percentage, ManagerOnly. Percentage and ManagerOnly are non-nullable here,
            ' so this overload never stores DBNull. Call the SetXNull methods afterwards for that.
            Dim columnValuesArray() As Object = New Object() {fldDiscountTypeID, fldDiscountTypeDescription, fldDiscountTypeActive, fldDiscountTypePercentage, DiscountTypeManagerOnly}
            rowDiscountType.ItemArray = columnValuesArray
            ' Raises the RowChanging and RowChanged events with the Add action. Fails if a column
            ' that disallows DBNull was left empty.
            Rows.Add(rowDiscountType)

            Return rowDiscountType

        End Function
        ''' <summary>
        ''' Clones the table schema 
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function Clone() As DataTable

            ' The clone gets its own columns, so InitVars points the column fields at them by
            ' name. Otherwise they would still refer to this table's columns.
            Dim cloneTable As clsDtDiscountType = DirectCast(MyBase.Clone, clsDtDiscountType)
            cloneTable.InitVars()
            Return cloneTable

        End Function

        ''' <summary>
        ''' Creates new instance of a datatable
        ''' </summary>
        ''' <returns>[DataTable]</returns>
        Protected Overrides Function CreateInstance() As DataTable

            ' Base operations such as Clone create the copy through this, so the copy is typed as
            ' well.
            Return New clsDtDiscountType

        End Function
        ''' <summary>
        ''' initialise data columns
        ''' </summary>
        Friend Sub InitVars()
            ' Lookups are by name. A column missing from the table leaves its field Nothing rather
            ' than throwing.
            m_dcfldDiscountTypeID = columns(FieldNamefldDiscountTypeID)
            m_dcfldDiscountTypeDescription = columns(FieldNamefldDiscountTypeDescription)
            m_dcfldDiscountTypeActive = columns(FieldNamefldDiscountTypeActive)
            m_dcfldDiscountTypePercentage = columns(FieldNamefldDiscountTypePercentage)
            m_dcDiscountTypeManagerOnly = columns(FieldNameDiscountTypeManagerOnly)
        End Sub

        ''' <summary>
        ''' initialise and configure data table's schema
        ''' </summary>
        Private Sub InitClass()

            ' The add order here sets the ItemArray order that AddDiscountTypeRow relies on. ID,
            ' description and active flag are required; percentage and manager flag allow DBNull.
            m_dcfldDiscountTypeID = New DataColumn(FieldNamefldDiscountTypeID, GetType(Long), Nothing, System.Data.MappingType.Element)
            m_dcfldDiscountTypeID.AllowDBNull = False
            columns.Add(m_dcfldDiscountTypeID)

            m_dcfldDiscountTypeDescription = New DataColumn(FieldNamefldDiscountTypeDescription, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldDiscountTypeDescription.AllowDBNull = False
            columns.Add(m_dcfldDiscountTypeDescription)

            m_dcfldDiscountTypeActive = New DataColumn(FieldNamefldDiscountTypeActive, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            m_dcfldDiscountTypeActive.AllowDBNull = False
            columns.Add(m_dcfldDiscountTypeActive)

            m_dcfldDiscountTypePercentage = New DataColumn(FieldNamefldDiscountTypePercentage, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldDiscountTypePercentage.AllowDBNull = True
            columns.Add(m_dcfldDiscountTypePercentage)

            m_dcDiscountTypeManagerOnly = New DataColumn(FieldNameDiscountTypeManagerOnly, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            m_dcDiscountTypeManagerOnly.AllowDBNull = True
            columns.Add(m_dcDiscountTypeManagerOnly)
        End Sub

        ''' <summary>
        ''' create and retun a new data row based on the data table's schema
        ''' </summary>
        ''' <returns>[clsDrDiscountType] data row</returns>
        Public Function NewDiscountTypeRow() As clsDrDiscountType

            ' The row is detached until passed to AddDiscountTypeRow. Its ID, description and
            ' active columns hold DBNull until set, and adding it that way throws.
            Return DirectCast(NewRow, clsDrDiscountType)

        End Function

        ''' <summary>
        ''' Creates a new data row from the passed in data row builder
        ''' </summary>
        ''' <param name="builder">the data row builder</param>
        ''' <returns>[DataRow]</returns>
        Protected Overrides Function NewRowFromBuilder( _
            ByVal builder As DataRowBuilder) As DataRow

            ' Every row this table creates is a clsDrDiscountType, which keeps the DirectCasts in
            ' Item, AddDiscountTypeRow, NewDiscountTypeRow and the event overrides valid.
            Return New clsDrDiscountType(builder)

        End Function

        ''' <summary>
        ''' Returns the data table's row type
        ''' </summary>
        ''' <returns>[DataRow type]</returns>
        Protected Overrides Function GetRowType() As System.Type

            Return GetType(clsDrDiscountType)

        End Function

        ''' <summary>
        ''' Fires the data row changed event
        ''' </summary>
        ''' <param name="e">the event arguments</param>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)

            MyBase.OnRowChanged(e)
            ' The base handlers run first. The check skips building the typed event arguments when
            ' nothing is subscribed.
            If Not (DiscountTypeRowChangedEvent Is Nothing) Then
                RaiseEvent DiscountTypeRowChanged(Me, New clsDtDiscountTypeRowChangeEventArgs(DirectCast(e.Row, clsDrDiscountType), e.Action))
            End If

        End Sub

        ''' <summary>
        ''' Fires the data row changing event
        ''' </summary>
        ''' <param name="e">the event arguments</param>
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)

            MyBase.OnRowChanging(e)
            ' Raised before the change is committed, so a handler that throws stops the change.
            If Not (DiscountTypeRowChangingEvent Is Nothing) Then
                RaiseEvent DiscountTypeRowChanging(Me, New clsDtDiscountTypeRowChangeEventArgs(DirectCast(e.Row, clsDrDiscountType), e.Action))
            End If

        End Sub


        ''' <summary>
        ''' Fires the data row deleted event
        ''' </summary>
        ''' <param name="e">the event arguments</param>
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)

            MyBase.OnRowDeleted(e)
            ' By now the row is Deleted, and reading its current values throws.
            If Not (DiscountTypeRowDeletedEvent Is Nothing) Then
                RaiseEvent DiscountTypeRowDeleted(Me, New clsDtDiscountTypeRowChangeEventArgs(DirectCast(e.Row, clsDrDiscountType), e.Action))
            End If

        End Sub

        ''' <summary>
        ''' Fires the data row deleting event
        ''' </summary>
        ''' <param name="e">the event arguments</param>
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)

            MyBase.OnRowDeleting(e)
            ' Raised while the row is still readable, before it becomes Deleted.
            If Not (DiscountTypeRowDeletingEvent Is Nothing) Then
                RaiseEvent DiscountTypeRowDeleting(Me, New clsDtDiscountTypeRowChangeEventArgs(DirectCast(e.Row, clsDrDiscountType), e.Action))
            End If

        End Sub

        ''' <summary>
        ''' remove a data row
        ''' </summary>
        ''' <param name="row">the data row to be removed</param>
        Public Sub RemoveDiscountTypeRow(ByVal row As clsDrDiscountType)

            ' Removes the row outright rather than marking it Deleted, so a later adapter update
            ' issues no DELETE for it.
            Rows.Remove(row)

        End Sub

    End Class
    ''' <summary>
    ''' Data class for a data table's row
    ''' </summary>
    Public Class clsDrDiscountType
        Inherits DataRow

        Private m_dtDiscountType As clsDtDiscountType

        Friend Sub New( _
            ByVal rb As DataRowBuilder)

            MyBase.New(rb)
            ' Keeps the owning typed table so each property can reach its column object directly
            ' rather than looking it up by name.
            m_dtDiscountType = DirectCast(Table, clsDtDiscountType)

        End Sub

        ''' <summary>
        ''' Gets and sets the value for the data row's "fldDiscountTypeID" column
        ''' </summary>
        ''' <returns>[Long]</returns>
        Public Property fldDiscountTypeID() As Long

            Get

                ' Throws InvalidCastException if the ID is still DBNull, as on a new row that was
                ' never set.
                Return CLng(Me(m_dtDiscountType.fldDiscountTypeIDColumn))

            End Get

            Set(ByVal value As Long)

                Me(m_dtDiscountType.fldDiscountTypeIDColumn) = value

            End Set

        End Property

        ''' <summary>
        ''' Gets and sets the value for the data row's "fldDiscountTypeDescription" column
        ''' </summary>
        ''' <returns>[String]</returns>
        Public Property fldDiscountTypeDescription() As String

            Get

                Return CStr(Me(m_dtDiscountType.fldDiscountTypeDescriptionColumn))

            End Get

            Set(ByVal value As String)

                Me(m_dtDiscountType.fldDiscountTypeDescriptionColumn) = value

            End Set

        End Property
        ''' <summary>
        ''' Gets and sets the value for the data row's "fldDiscountTypeActive" column
        ''' </summary>
        ''' <returns>[Boolean]</returns>
        Public Property fldDiscountTypeActive() As Boolean

            Get

                Return CBool(Me(m_dtDiscountType.fldDiscountTypeActiveColumn))

            End Get

            Set(ByVal value As Boolean)

                Me(m_dtDiscountType.fldDiscountTypeActiveColumn) = value

            End Set

        End Property

        ''' <summary>
        ''' Gets and sets the value for the data row's "fldDiscountTypePercentage" column
        ''' </summary>
        ''' <returns>[Decimal]</returns>
        Public Property fldDiscountTypePercentage() As Decimal

            Get

                Try

                    ' DBNull cannot be cast to Decimal, so a null percentage throws
                    ' StrongTypingException here. Check IsfldDiscountTypePercentageNull before
                    ' reading.
                    Return CDec(Me(m_dtDiscountType.fldDiscountTypePercentageColumn))

                Catch e As InvalidCastException

                    Throw New StrongTypingException("The value for column 'fldDiscountTypePercentage' in table 'dtDataTable' is DBNull.", e)

                End Try

            End Get

            Set(ByVal value As Decimal)

                Me(m_dtDiscountType.fldDiscountTypePercentageColumn) = value

            End Set

        End Property

        ''' <summary>
        ''' Returns if the data row's "fldDiscountTypePercentage" column has null values
        ''' </summary>
        ''' <returns>[Boolean]</returns>
        Public Function IsfldDiscountTypePercentageNull() As Boolean

            Return IsNull(m_dtDiscountType.fldDiscountTypePercentageColumn)

        End Function

        ''' <summary>
        ''' Sets nulls for the data row's "fldDiscountTypePercentage" column value
        ''' </summary>
        Public Sub SetfldDiscountTypePercentageNull()

            ' Convert.DBNull is DBNull.Value; this is the only way to clear the column, because
            ' the setter takes a non-nullable Decimal.
            Me(m_dtDiscountType.fldDiscountTypePercentageColumn) = Convert.DBNull

        End Sub
        ''' <summary>
        ''' Gets and sets the value for the data row's "DiscountTypeManagerOnly" column
        ''' </summary>
        ''' <returns>[Boolean]</returns>
        Public Property DiscountTypeManagerOnly() As Boolean

            Get

                Try

                    ' A null manager flag throws StrongTypingException. Check
                    ' IsDiscountTypeManagerOnlyNull before reading.
                    Return CBool(Me(m_dtDiscountType.DiscountTypeManagerOnlyColumn))

                Catch e As InvalidCastException

                    Throw New StrongTypingException("The value for column 'DiscountTypeManagerOnly' in table 'dtDataTable' is DBNull.", e)

                End Try

            End Get

            Set(ByVal value As Boolean)

                Me(m_dtDiscountType.DiscountTypeManagerOnlyColumn) = value

            End Set

        End Property

        ''' <summary>
        ''' Returns if the data row's "DiscountTypeManagerOnly" column has null values
        ''' </summary>
        ''' <returns>[Boolean]</returns>
        Public Function IsDiscountTypeManagerOnlyNull() As Boolean

            Return IsNull(m_dtDiscountType.DiscountTypeManagerOnlyColumn)

        End Function

        ''' <summary>
        ''' Sets nulls for the data row's "DiscountTypeManagerOnly" column value
        ''' </summary>
        Public Sub SetDiscountTypeManagerOnlyNull()

            ' The only way to clear the flag, because the setter takes a non-nullable Boolean.
            Me(m_dtDiscountType.DiscountTypeManagerOnlyColumn) = Convert.DBNull

        End Sub

    End Class

    ''' <summary>
    ''' Event class for data row changed event
    ''' </summary>
    Public Class clsDtDiscountTypeRowChangeEventArgs
        Inherits EventArgs

        Private eventRow As clsDrDiscountType
        Private eventAction As DataRowAction
        ''' <summary>
        ''' Constructor with the event datatable's row and data action
        ''' </summary>
        ''' <param name="row">[clsDrDiscountType] event data row</param>
        ''' <param name="action">[DataRowAction] event data action</param>
        Public Sub New(ByVal row As clsDrDiscountType, ByVal action As DataRowAction)

            ' Keeps the row and action exactly as the table reported them; the action is Delete
            ' for the deleting and deleted events.
            eventRow = row
            eventAction = action

        End Sub

        Public ReadOnly Property Row() As clsDrDiscountType

            Get

                Return eventRow

            End Get

        End Property

        Public ReadOnly Property Action() As DataRowAction

            Get

                Return eventAction

            End Get

        End Property

    End Class

#End Region


End Class
