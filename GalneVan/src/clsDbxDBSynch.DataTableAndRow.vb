' Defines a typed DataTable for synchronisation site settings, its typed row class and the
' event-argument class that its row events carry. The table builds six columns in a fixed order:
' ID, site name, URL, client flag, active flag and password. It caches each column object in a
' field. The row class reads and writes values through those cached columns, reaching them via its
' owning table. AddxDBSynchRow fills rows by position, so column order matters. After cloning or a
' schema reload, InitVars must run again so the cached column fields refer to that table's own
' columns.
Partial Public NotInheritable Class clsDbxDBSynch

	''' <summary>
	'''Represents the strongly named DataTable class.
	'''</summary>
	Partial Public Class clsDtxDBSynch
		Inherits Global.System.Data.TypedTableBase(Of clsDrxDBSynch)

		''' <summary>
		''' Raised from OnRowDeleted after the base handling, with the row wrapped in the typed
		''' argument class.
		''' </summary>
		Public Event xDBSynchRowDeleted As xDBSynchRowChangeEventHandler

		''' <summary>
		''' Adds a row created by NewxDBSynchRow. The DataRowCollection throws if the row belongs to
		''' another table or has already been added.
		''' </summary>
		Public Overloads Sub AddxDBSynchRow(ByVal row As clsDrxDBSynch)
			Me.Rows.Add(row)
		End Sub

		''' <summary>
		''' Creates, fills and adds a row in one step. Values are assigned by position through
		''' ItemArray, so the argument order must match the column order built in InitClass. For
		''' example, the fourth value, DBSynchIsClient, lands in the fourth column.
		''' </summary>
		Public Overloads Function AddxDBSynchRow(ByVal DBSynchID As System.Guid, ByVal DBSynchSiteName As String, ByVal DBSynchURL As String, ByVal DBSynchIsClient As Boolean, ByVal DBSynchIsActive As Boolean, ByVal DBSynchPassword As String) As clsDrxDBSynch
			' NewRow goes through NewRowFromBuilder, which returns clsDrxDBSynch, so this cast
			' holds.
			Dim rowxDBSynchRow As clsDrxDBSynch = CType(Me.NewRow, clsDrxDBSynch)
			Dim columnValuesArray() As Object = New Object() {DBSynchID, DBSynchSiteName, DBSynchURL, DBSynchIsClient, DBSynchIsActive, DBSynchPassword}
			rowxDBSynchRow.ItemArray = columnValuesArray
			' Adding raises the base RowChanging and RowChanged notifications, which reach the
			' typed events through the overrides below.
			Me.Rows.Add(rowxDBSynchRow)
			Return rowxDBSynchRow
		End Function

		''' <summary>
		''' The base Clone copies the schema into a fresh instance obtained from CreateInstance.
		''' InitVars then rebinds that copy's cached column fields to the copy's own columns.
		''' </summary>
		Public Overrides Function Clone() As Global.System.Data.DataTable
			Dim cln As clsDtxDBSynch = CType(MyBase.Clone, clsDtxDBSynch)
			cln.InitVars()
			Return cln
		End Function

		''' <summary>
		''' The base class calls this when it needs a new empty table of this type, as in Clone, so
		''' copies stay typed.
		''' </summary>
		Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
			Return New clsDtxDBSynch()
		End Function

		''' <summary>
		''' Looks columns up by name rather than creating them, so it suits a table whose columns
		''' already exist. A name absent from the collection leaves the matching field Nothing.
		''' </summary>
		Friend Sub InitVars()
			Me.m_dcDBSynchID = MyBase.Columns(FieldNameDBSynchID)
			Me.m_dcDBSynchSiteName = MyBase.Columns(FieldNameDBSynchSiteName)
			Me.m_dcDBSynchURL = MyBase.Columns(FieldNameDBSynchURL)
			Me.m_dcDBSynchIsClient = MyBase.Columns(FieldNameDBSynchIsClient)
			Me.m_dcDBSynchIsActive = MyBase.Columns(FieldNameDBSynchIsActive)
			Me.m_dcDBSynchPassword = MyBase.Columns(FieldNameDBSynchPassword)
		End Sub

		''' <summary>
		''' Builds the schema in the order that AddxDBSynchRow's positional array depends on. Only
		''' DBSynchID forbids DBNull; the other five columns accept it, which is why the row class
		''' has Is…Null and Set…Null helpers for them. All columns map to XML elements.
		''' </summary>
		Private Sub InitClass()
			Me.m_dcDBSynchID = New Global.System.Data.DataColumn(FieldNameDBSynchID, GetType(System.Guid), Nothing, Global.System.Data.MappingType.Element)
			Me.m_dcDBSynchID.AllowDBNull = false
			MyBase.Columns.Add(Me.m_dcDBSynchID)
			Me.m_dcDBSynchSiteName = New Global.System.Data.DataColumn(FieldNameDBSynchSiteName, GetType(String), Nothing, Global.System.Data.MappingType.Element)
			Me.m_dcDBSynchSiteName.AllowDBNull = true
			MyBase.Columns.Add(Me.m_dcDBSynchSiteName)
			Me.m_dcDBSynchURL = New Global.System.Data.DataColumn(FieldNameDBSynchURL, GetType(String), Nothing, Global.System.Data.MappingType.Element)
			Me.m_dcDBSynchURL.AllowDBNull = true
			MyBase.Columns.Add(Me.m_dcDBSynchURL)
			Me.m_dcDBSynchIsClient = New Global.System.Data.DataColumn(FieldNameDBSynchIsClient, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
			Me.m_dcDBSynchIsClient.AllowDBNull = true
			MyBase.Columns.Add(Me.m_dcDBSynchIsClient)
			Me.m_dcDBSynchIsActive = New Global.System.Data.DataColumn(FieldNameDBSynchIsActive, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
			Me.m_dcDBSynchIsActive.AllowDBNull = true
			MyBase.Columns.Add(Me.m_dcDBSynchIsActive)
			Me.m_dcDBSynchPassword = New Global.System.Data.DataColumn(FieldNameDBSynchPassword, GetType(String), Nothing, Global.System.Data.MappingType.Element)
			Me.m_dcDBSynchPassword.AllowDBNull = true
			MyBase.Columns.Add(Me.m_dcDBSynchPassword)
		End Sub

		''' <summary>
		''' Returns a detached row that has the schema but is not yet in Rows. Pass it to
		''' AddxDBSynchRow to insert it.
		''' </summary>
		Public Function NewxDBSynchRow() As clsDrxDBSynch
			Return CType(Me.NewRow, clsDrxDBSynch)
		End Function

		''' <summary>
		''' The framework calls this whenever a row is created, so rows built by this table are
		''' clsDrxDBSynch instances.
		''' </summary>
		Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
			Return New clsDrxDBSynch(builder)
		End Function

		''' <summary>
		''' Tells the base class which row type to use when it creates typed row arrays.
		''' </summary>
		Protected Overrides Function GetRowType() As Global.System.Type
			Return GetType(clsDrxDBSynch)
		End Function

		''' <summary>
		''' Base processing runs first. The typed event, and its argument object, is only created
		''' when a handler is attached.
		''' </summary>
		Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
			MyBase.OnRowChanged(e)
			If (Not (Me.xDBSynchRowChangedEvent) Is Nothing) Then
				RaiseEvent xDBSynchRowChanged(Me, New clsDtxDBSynchRowChangeEventArgs(CType(e.Row, clsDrxDBSynch), e.Action))
			End If
		End Sub

		''' <summary>
		''' Fires before the change is committed, with the same typed wrapping as OnRowChanged.
		''' </summary>
		Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
			MyBase.OnRowChanging(e)
			If (Not (Me.xDBSynchRowChangingEvent) Is Nothing) Then
				RaiseEvent xDBSynchRowChanging(Me, New clsDtxDBSynchRowChangeEventArgs(CType(e.Row, clsDrxDBSynch), e.Action))
			End If
		End Sub

		''' <summary>
		''' Same pattern for deletion: the base notification runs, then the typed event carries the
		''' row and its action.
		''' </summary>
		Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
			MyBase.OnRowDeleted(e)
			If (Not (Me.xDBSynchRowDeletedEvent) Is Nothing) Then
				RaiseEvent xDBSynchRowDeleted(Me, New clsDtxDBSynchRowChangeEventArgs(CType(e.Row, clsDrxDBSynch), e.Action))
			End If
		End Sub

		Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
			MyBase.OnRowDeleting(e)
			If (Not (Me.xDBSynchRowDeletingEvent) Is Nothing) Then
				RaiseEvent xDBSynchRowDeleting(Me, New clsDtxDBSynchRowChangeEventArgs(CType(e.Row, clsDrxDBSynch), e.Action))
			End If
		End Sub

		''' <summary>
		''' DataRowCollection.Remove takes the row out of the collection entirely rather than
		''' leaving it marked Deleted, so no deleted version remains for change tracking.
		''' </summary>
		Public Sub RemovexDBSynchRow(ByVal row As clsDrxDBSynch)
			Me.Rows.Remove(row)
		End Sub

		''' <summary>
		''' Handler signature shared by the four typed row events.
		''' </summary>
		Public Delegate Sub xDBSynchRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtxDBSynchRowChangeEventArgs)

	End Class

	'''<summary>
	'''Represents strongly named DataRow class.
	'''</summary>
	Public Class clsDrxDBSynch
		Inherits Global.System.Data.DataRow

		''' <summary>
		''' Owning table, cached once at construction so each property can reach its typed column
		''' objects.
		''' </summary>
		Private m_dtxDBSynch As clsDtxDBSynch

		''' <summary>
		''' Rows are built through NewRowFromBuilder. The cast expects the builder's table to be a
		''' clsDtxDBSynch.
		''' </summary>
		Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
			MyBase.New(rb)
			Me.m_dtxDBSynch = CType(Me.Table, clsDtxDBSynch)
		End Sub

		Public Property DBSynchID() As System.Guid
			Get
				' An empty Guid is returned only when the indexer yields Nothing; otherwise the
				' stored value is cast directly.
				Dim value As Object = Me(Me.m_dtxDBSynch.DBSynchIDColumn)
				If (value Is Nothing) Then
					Return New System.Guid()
				Else
					Return CType(value,System.Guid)
				End If
			End Get
			Set(ByVal value As System.Guid)
				Me(Me.m_dtxDBSynch.DBSynchIDColumn) = value
			End Set
		End Property

		Public Property DBSynchSiteName() As String
			Get
				' Casting DBNull to String throws InvalidCastException, which is rethrown as
				' StrongTypingException. Call IsDBSynchSiteNameNull first when the value may be
				' empty.
				Try 
					Return CType(Me(Me.m_dtxDBSynch.DBSynchSiteNameColumn),String)
				Catch e As Global.System.InvalidCastException
					Throw New Global.System.Data.StrongTypingException("The value for column 'DBSynchSiteName' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set(ByVal value As String)
				' Assigning Nothing through the DataRow indexer stores DBNull.
				Me(Me.m_dtxDBSynch.DBSynchSiteNameColumn) = value
			End Set
		End Property

		''' <summary>
		''' Pair with SetDBSynchSiteNameNull to test or clear the column without going through the
		''' throwing getter.
		''' </summary>
		Public Function IsDBSynchSiteNameNull() As Boolean
			Return Me.IsNull(Me.m_dtxDBSynch.DBSynchSiteNameColumn)
		End Function

		Public Sub SetDBSynchSiteNameNull()
			Me(Me.m_dtxDBSynch.DBSynchSiteNameColumn) = Global.System.Convert.DBNull
		End Sub

		Public Property DBSynchURL() As String
			Get
				' Same DBNull handling as DBSynchSiteName: check IsDBSynchURLNull before reading.
				Try 
					Return CType(Me(Me.m_dtxDBSynch.DBSynchURLColumn),String)
				Catch e As Global.System.InvalidCastException
					Throw New Global.System.Data.StrongTypingException("The value for column 'DBSynchURL' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set(ByVal value As String)
				Me(Me.m_dtxDBSynch.DBSynchURLColumn) = value
			End Set
		End Property

		Public Function IsDBSynchURLNull() As Boolean
			Return Me.IsNull(Me.m_dtxDBSynch.DBSynchURLColumn)
		End Function

		Public Sub SetDBSynchURLNull()
			Me(Me.m_dtxDBSynch.DBSynchURLColumn) = Global.System.Convert.DBNull
		End Sub

		Public Property DBSynchIsClient() As Boolean
			Get
				' DBNull cannot be cast to Boolean, so reading an unset flag throws
				' StrongTypingException instead of returning False.
				Try 
					Return CType(Me(Me.m_dtxDBSynch.DBSynchIsClientColumn),Boolean)
				Catch e As Global.System.InvalidCastException
					Throw New Global.System.Data.StrongTypingException("The value for column 'DBSynchIsClient' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set(ByVal value As Boolean)
				Me(Me.m_dtxDBSynch.DBSynchIsClientColumn) = value
			End Set
		End Property

		Public Function IsDBSynchIsClientNull() As Boolean
			Return Me.IsNull(Me.m_dtxDBSynch.DBSynchIsClientColumn)
		End Function

		Public Sub SetDBSynchIsClientNull()
			Me(Me.m_dtxDBSynch.DBSynchIsClientColumn) = Global.System.Convert.DBNull
		End Sub

		Public Property DBSynchIsActive() As Boolean
			Get
				' Same as DBSynchIsClient: a null flag throws rather than reading as False.
				Try 
					Return CType(Me(Me.m_dtxDBSynch.DBSynchIsActiveColumn),Boolean)
				Catch e As Global.System.InvalidCastException
					Throw New Global.System.Data.StrongTypingException("The value for column 'DBSynchIsActive' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set(ByVal value As Boolean)
				Me(Me.m_dtxDBSynch.DBSynchIsActiveColumn) = value
			End Set
		End Property

		Public Function IsDBSynchIsActiveNull() As Boolean
			Return Me.IsNull(Me.m_dtxDBSynch.DBSynchIsActiveColumn)
		End Function

		Public Sub SetDBSynchIsActiveNull()
			Me(Me.m_dtxDBSynch.DBSynchIsActiveColumn) = Global.System.Convert.DBNull
		End Sub

		Public Property DBSynchPassword() As String
			Get
				' Same DBNull-to-StrongTypingException handling as the other string columns.
				Try 
					Return CType(Me(Me.m_dtxDBSynch.DBSynchPasswordColumn),String)
				Catch e As Global.System.InvalidCastException
					Throw New Global.System.Data.StrongTypingException("The value for column 'DBSynchPassword' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set(ByVal value As String)
				Me(Me.m_dtxDBSynch.DBSynchPasswordColumn) = value
			End Set
		End Property

		Public Function IsDBSynchPasswordNull() As Boolean
			Return Me.IsNull(Me.m_dtxDBSynch.DBSynchPasswordColumn)
		End Function

		Public Sub SetDBSynchPasswordNull()
			Me(Me.m_dtxDBSynch.DBSynchPasswordColumn) = Global.System.Convert.DBNull
		End Sub

	End Class

	'''<summary>
	'''Row event argument class
	'''</summary>
	Public Class clsDtxDBSynchRowChangeEventArgs
		Inherits Global.System.EventArgs

		Private eventRow As clsDrxDBSynch

		Private eventAction As Global.System.Data.DataRowAction

		''' <summary>
		''' Wraps the typed row and the DataRowAction reported by the base event, for example Add
		''' when a new row is inserted.
		''' </summary>
		Public Sub New(ByVal row As clsDrxDBSynch, ByVal action As Global.System.Data.DataRowAction)
			MyBase.New
			Me.eventRow = row
			Me.eventAction = action
		End Sub

		Public ReadOnly Property Row() As clsDrxDBSynch
			Get
				Return Me.eventRow
			End Get
		End Property

		Public ReadOnly Property Action() As Global.System.Data.DataRowAction
			Get
				Return Me.eventAction
			End Get
		End Property

	End Class


End Class
