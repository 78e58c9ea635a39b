' Defines a typed table of POS permissions, its typed row class and the event data for row
' changes. Each row has four non-null columns: two Guids, a name string and a Boolean grant flag.
' NewRowFromBuilder makes the table create typed rows, and each row caches its table to reach the
' column objects for its property accessors. InitVars must run after deserialization or cloning so
' the column fields point at that instance's own columns. The OnRow overrides raise typed events
' after the base events.
Option Explicit On
Option Infer Off
Imports System.Data.Common

Partial Public NotInheritable Class clsDbPosPermissions

  Partial Public Class clsDtPosPermissions
    Inherits TypedTableBase(Of clsDrPosPermissions)

    ''' <summary>
    ''' Copies table-level settings from an existing table. The source table must belong to a
    ''' DataSet, because its DataSet's settings are read for comparison.
    ''' </summary>
    Friend Sub New(ByVal table As DataTable)
      Me.TableName = table.TableName
      ' Sets CaseSensitive only when it differs from the DataSet's value, so in the usual case the
      ' table keeps inheriting the DataSet setting.
      If table.CaseSensitive <> table.DataSet.CaseSensitive Then Me.CaseSensitive = table.CaseSensitive
      ' Locales are compared by their culture name string, not by object identity.
      If table.Locale.ToString <> table.DataSet.Locale.ToString Then Me.Locale = table.Locale
      If table.Namespace <> table.DataSet.Namespace Then Me.Namespace = table.Namespace
      Me.Prefix = table.Prefix
      Me.MinimumCapacity = table.MinimumCapacity
    End Sub

    Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, _
                      ByVal context As Runtime.Serialization.StreamingContext)
      ' The base constructor restores the columns from the stream. InitVars then binds the column
      ' fields to them, and the column properties would return Nothing without it.
      MyBase.New(info, context)
      Me.InitVars()
    End Sub

    Public ReadOnly Property PosPermissionIDColumn() As DataColumn
      Get
        Return Me.m_dcPosPermissionID
      End Get
    End Property

    Public ReadOnly Property PrivilegeIDColumn() As DataColumn
      Get
        Return Me.m_dcPrivilegeID
      End Get
    End Property

    Public ReadOnly Property PermissionNameColumn() As DataColumn
      Get
        Return Me.m_dcPermissionName
      End Get
    End Property

    Public ReadOnly Property PermissionGrantedColumn() As DataColumn
      Get
        Return Me.m_dcPermissionGranted
      End Get
    End Property

    Public ReadOnly Property Count() As Integer
      Get
        Return Me.Rows.Count
      End Get
    End Property

    ''' <summary>
    ''' The cast succeeds because NewRowFromBuilder makes every row created by this table a
    ''' clsDrPosPermissions. An out-of-range index throws from Rows.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrPosPermissions
      Get
        Return CType(Me.Rows(index), clsDrPosPermissions)
      End Get
    End Property

    Public Overloads Sub AddPosPermissionsRow(ByVal row As clsDrPosPermissions)
      Me.Rows.Add(row)
    End Sub

    ''' <summary>
    ''' The array order must match the column order set up in InitClass. For example, (g1, g2,
    ''' "Void", True) fills the ID, privilege, name and granted columns in that order.
    ''' </summary>
    Public Overloads Function AddPosPermissionsRow(ByVal PosPermissionID As Guid, ByVal PrivilegeID As Guid, _
                                                   ByVal PermissionName As String, ByVal PermissionGranted As Boolean) As clsDrPosPermissions
      Dim rowclsDrPosPermissions As clsDrPosPermissions = CType(Me.NewRow, clsDrPosPermissions)
      Dim columnValuesArray() As Object = New Object() {PosPermissionID, PrivilegeID,
          PermissionName, PermissionGranted}
      rowclsDrPosPermissions.ItemArray = columnValuesArray
      Me.Rows.Add(rowclsDrPosPermissions)
      Return rowclsDrPosPermissions
    End Function

    ''' <summary>
    ''' The base Clone creates the copy through CreateInstance and copies the column schema. Without
    ''' InitVars, the copy's fields would stay unset, since the copy is a new instance.
    ''' </summary>
    Public Overrides Function Clone() As DataTable
      Dim cln As clsDtPosPermissions = CType(MyBase.Clone, clsDtPosPermissions)
      cln.InitVars()
      Return cln
    End Function

    ''' <summary>
    ''' Used by the base Clone and Copy so that copies are of this typed class and not a plain
    ''' DataTable.
    ''' </summary>
    Protected Overrides Function CreateInstance() As DataTable
      Return New clsDtPosPermissions
    End Function

    ''' <summary>
    ''' Finds columns by name. If a column is absent, the indexer returns Nothing and that field
    ''' stays Nothing.
    ''' </summary>
    Friend Sub InitVars()
      Me.m_dcPosPermissionID = Me.Columns(FieldNamePosPermissionID)
      Me.m_dcPrivilegeID = Me.Columns(FieldNamePrivilegeID)
      Me.m_dcPermissionName = Me.Columns(FieldNamePermissionName)
      Me.m_dcPermissionGranted = Me.Columns(FieldNamePermissionGranted)
    End Sub

    ''' <summary>
    ''' Creates the four columns, all non-nullable. The order they are added sets their positions in
    ''' ItemArray.
    ''' </summary>
    Private Sub InitClass()
      Me.m_dcPosPermissionID = New DataColumn(FieldNamePosPermissionID, GetType(Guid), Nothing, MappingType.Element)
      Me.m_dcPosPermissionID.AllowDBNull = False
      Me.Columns.Add(Me.m_dcPosPermissionID)
      Me.m_dcPrivilegeID = New DataColumn(FieldNamePrivilegeID, GetType(Guid), Nothing, MappingType.Element)
      Me.m_dcPrivilegeID.AllowDBNull = False
      Me.Columns.Add(Me.m_dcPrivilegeID)
      Me.m_dcPermissionName = New DataColumn(FieldNamePermissionName, GetType(String), Nothing, MappingType.Element)
      Me.m_dcPermissionName.AllowDBNull = False
      Me.Columns.Add(Me.m_dcPermissionName)
      Me.m_dcPermissionGranted = New DataColumn(FieldNamePermissionGranted, GetType(Boolean), Nothing, MappingType.Element)
      Me.m_dcPermissionGranted.AllowDBNull = False
      Me.Columns.Add(Me.m_dcPermissionGranted)
    End Sub

    Public Function NewPosPermissionsRow() As clsDrPosPermissions
      Return CType(Me.NewRow, clsDrPosPermissions)
    End Function

    ''' <summary>
    ''' This is how every NewRow call on this table produces a typed row.
    ''' </summary>
    Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
      Return New clsDrPosPermissions(builder)
    End Function

    Protected Overrides Function GetRowType() As System.Type
      Return GetType(clsDrPosPermissions)
    End Function

    ''' <summary>
    ''' Runs the base handling first. The check skips building event args when no handler is
    ''' attached. The same pattern is used for Changing, Deleted and Deleting.
    ''' </summary>
    Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
      MyBase.OnRowChanged(e)
      If (Not (Me.PosPermissionsRowChangedEvent) Is Nothing) Then
        RaiseEvent PosPermissionsRowChanged(Me, New clsDtPosPermissionsRowChangeEventArgs(CType(e.Row, clsDrPosPermissions), e.Action))
      End If
    End Sub

    Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
      MyBase.OnRowChanging(e)
      If (Not (Me.PosPermissionsRowChangingEvent) Is Nothing) Then
        RaiseEvent PosPermissionsRowChanging(Me, New clsDtPosPermissionsRowChangeEventArgs(CType(e.Row, clsDrPosPermissions), e.Action))
      End If
    End Sub

    Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
      MyBase.OnRowDeleted(e)
      If (Not (Me.PosPermissionsRowDeletedEvent) Is Nothing) Then
        RaiseEvent PosPermissionsRowDeleted(Me, New clsDtPosPermissionsRowChangeEventArgs(CType(e.Row, clsDrPosPermissions), e.Action))
      End If
    End Sub

    Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
      MyBase.OnRowDeleting(e)
      If (Not (Me.PosPermissionsRowDeletingEvent) Is Nothing) Then
        RaiseEvent PosPermissionsRowDeleting(Me, New clsDtPosPermissionsRowChangeEventArgs(CType(e.Row, clsDrPosPermissions), e.Action))
      End If
    End Sub

    Public Sub RemovePosPermissionsRow(ByVal row As clsDrPosPermissions)
      Me.Rows.Remove(row)
    End Sub

    Public Delegate Sub PosPermissionsRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPosPermissionsRowChangeEventArgs)

  End Class

  Public Class clsDrPosPermissions
    Inherits DataRow

    ''' <summary>
    ''' Cached when the row is built, so each accessor reaches its column object without casting
    ''' Table again.
    ''' </summary>
    Private m_dtPosPermissions As clsDtPosPermissions

    Friend Sub New(ByVal rb As DataRowBuilder)
      MyBase.New(rb)
      Me.m_dtPosPermissions = CType(Me.Table, clsDtPosPermissions)
    End Sub

    Public Property PosPermissionID() As Guid
      Get
        ' DBNull is not Nothing, so a DBNull value would fail the Guid cast. The Nothing branch
        ' converts to Guid.Empty.
        Dim tempVal As Object = Me(Me.m_dtPosPermissions.PosPermissionIDColumn)
        If tempVal Is Nothing Then 
          Return Nothing
        Else 
          Return CType(tempVal, Guid)
        End If
      End Get
      Set
        Me(Me.m_dtPosPermissions.PosPermissionIDColumn) = value
      End Set
    End Property

    Public Property PrivilegeID() As Guid
      Get
        Dim tempVal As Object = Me(Me.m_dtPosPermissions.PrivilegeIDColumn)
        If tempVal Is Nothing Then
          Return Nothing
        Else
          Return CType(tempVal, Guid)
        End If
      End Get
      Set
        Me(Me.m_dtPosPermissions.PrivilegeIDColumn) = value
      End Set
    End Property

    Public Property PermissionName() As String
      Get
        ' CStr throws on a DBNull value. The column's AllowDBNull setting keeps stored values from
        ' being null.
        Return CStr(Me(Me.m_dtPosPermissions.PermissionNameColumn))
      End Get
      Set
        Me(Me.m_dtPosPermissions.PermissionNameColumn) = value
      End Set
    End Property

    Public Property PermissionGranted() As Boolean
      Get
        ' CBool has the same DBNull limitation as the name getter.
        Return CBool(Me(Me.m_dtPosPermissions.PermissionGrantedColumn))
      End Get
      Set
        Me(Me.m_dtPosPermissions.PermissionGrantedColumn) = value
      End Set
    End Property

  End Class

  ''' <summary>
  ''' Carries the typed row and the DataRowAction that the typed table events pass to their
  ''' handlers.
  ''' </summary>
  Public Class clsDtPosPermissionsRowChangeEventArgs
    Inherits EventArgs

    Private eventRow As clsDrPosPermissions
    Private eventAction As DataRowAction

    Public Sub New(ByVal row As clsDrPosPermissions, ByVal action As DataRowAction)
      MyBase.New()
      Me.eventRow = row
      Me.eventAction = action
    End Sub

    Public ReadOnly Property Row() As clsDrPosPermissions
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
