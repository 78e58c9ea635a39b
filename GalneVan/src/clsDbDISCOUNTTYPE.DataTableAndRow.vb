' Defines a strongly typed DataTable and DataRow for discount-type records, nested in the partial
' class clsDbDISCOUNTTYPE, together with helpers that build SqlParameters and filter an in-memory
' table with them. The records hold a long ID, a description, an active flag and an optional
' percentage. The table either creates its four columns in InitClass or, after cloning or
' deserialization, rebinds its column fields to existing columns through InitVars. Rows read and
' write their values through the owning table's column properties. LookupDataTableFromTable turns
' SqlParameters into a DataTable.Select filter and copies the matching rows into a fresh typed
' table, while row change and delete notifications are re-raised as typed events.
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports System.Globalization

Partial Public NotInheritable Class clsDbDISCOUNTTYPE

  ''' <summary>
  ''' Keeps each column in a field so rows can index by DataColumn instead of looking the column up
  ''' by name on every access.
  ''' </summary>
  Public Class clsDtDISCOUNTTYPE
    Inherits TypedTableBase(Of clsDrDISCOUNTTYPE)

   ''' <summary>
   ''' These fields are Nothing until InitClass or InitVars runs.
   ''' </summary>
   Private m_dcfldDiscountTypeID As DataColumn
   Private m_dcfldDiscountTypeDescription As DataColumn
   Private m_dcfldDiscountTypeActive As DataColumn
   Private m_dcfldDiscountTypePercentage As DataColumn

   Public Event DISCOUNTTYPERowChanging As DISCOUNTTYPERowChangeEventHandler
   Public Event DISCOUNTTYPERowChanged As DISCOUNTTYPERowChangeEventHandler
   Public Event DISCOUNTTYPERowDeleting As DISCOUNTTYPERowChangeEventHandler
   Public Event DISCOUNTTYPERowDeleted As DISCOUNTTYPERowChangeEventHandler

   ''' <summary>
   ''' Handlers receive the typed row, so they need no cast from DataRow.
   ''' </summary>
   Public Delegate Sub DISCOUNTTYPERowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtDISCOUNTTYPERowChangeEventArgs)

   ''' <summary>
   ''' Column creation is bracketed by BeginInit and EndInit, so the table finishes initializing
   ''' once all four columns exist.
   ''' </summary>
   Public Sub New()
    Me.TableName = "DISCOUNTTYPE"
    Me.BeginInit()
    InitClass()
    Me.EndInit()
   End Sub

   ''' <summary>
   ''' Copies case sensitivity, locale and namespace only where the source table differs from its
   ''' DataSet, so values left alone keep following the DataSet. It creates no columns and does not
   ''' set the column fields. table.DataSet must not be Nothing, since it is read unconditionally.
   ''' </summary>
   Friend Sub New(ByVal table As DataTable)
    Me.TableName = table.TableName
    If table.CaseSensitive <> table.DataSet.CaseSensitive Then
      Me.CaseSensitive = table.CaseSensitive
    End If
    If table.Locale.ToString() <> table.DataSet.Locale.ToString() Then
      Me.Locale = table.Locale
    End If
    If table.Namespace <> table.DataSet.Namespace Then
      Me.Namespace = table.Namespace
    End If
    Me.Prefix = table.Prefix
    Me.MinimumCapacity = table.MinimumCapacity
   End Sub

   ''' <summary>
   ''' The base constructor restores the schema from the serialized data, and InitVars then binds
   ''' the fields to those restored columns by name.
   ''' </summary>
   Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
    MyBase.New(info, context)
    InitVars()
   End Sub

   Public ReadOnly Property fldDiscountTypeIDColumn() As DataColumn
    Get
      Return m_dcfldDiscountTypeID
    End Get
   End Property

   Public ReadOnly Property fldDiscountTypeDescriptionColumn() As DataColumn
    Get
      Return m_dcfldDiscountTypeDescription
    End Get
   End Property

   Public ReadOnly Property fldDiscountTypeActiveColumn() As DataColumn
    Get
      Return m_dcfldDiscountTypeActive
    End Get
   End Property

   Public ReadOnly Property fldDiscountTypePercentageColumn() As DataColumn
    Get
      Return m_dcfldDiscountTypePercentage
    End Get
   End Property

   Public ReadOnly Property Count() As Integer
    Get
      Return Me.Rows.Count
    End Get
   End Property

   ''' <summary>
   ''' The cast holds because NewRowFromBuilder makes every row of this table a clsDrDISCOUNTTYPE.
   ''' </summary>
   Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrDISCOUNTTYPE
    Get
      Return CType(Me.Rows(index), clsDrDISCOUNTTYPE)
    End Get
   End Property

   Public Sub AddDISCOUNTTYPERow(ByVal row As clsDrDISCOUNTTYPE)
    Me.Rows.Add(row)
   End Sub

   ''' <summary>
   ''' Values go into ItemArray by position, so their order must match the column order set in
   ''' InitClass. For example, (3, "Staff", True, 12.5D) sets ID 3, description "Staff", active True
   ''' and percentage 12.5.
   ''' </summary>
   Public Function AddDISCOUNTTYPERow(ByVal fldDiscountTypeID As Long, ByVal fldDiscountTypeDescription As String, ByVal fldDiscountTypeActive As Boolean, ByVal fldDiscountTypePercentage As Decimal) As clsDrDISCOUNTTYPE
    Dim drNew As clsDrDISCOUNTTYPE = CType(Me.NewRow(), clsDrDISCOUNTTYPE)
    Dim aoValues As Object() = New Object() {fldDiscountTypeID, fldDiscountTypeDescription, fldDiscountTypeActive, fldDiscountTypePercentage}
    drNew.ItemArray = aoValues
    Me.Rows.Add(drNew)
    Return drNew
   End Function

   ''' <summary>
   ''' After the base clone, InitVars points the clone's fields at the clone's own columns, so its
   ''' rows do not read through the original table's columns.
   ''' </summary>
   Public Overrides Function Clone() As DataTable
    Dim dtClone As clsDtDISCOUNTTYPE = CType(MyBase.Clone(), clsDtDISCOUNTTYPE)
    dtClone.InitVars()
    Return dtClone
   End Function

   Protected Overrides Function CreateInstance() As DataTable
    Return New clsDtDISCOUNTTYPE()
   End Function

#Region "InitVars"

   ''' <remarks/>
   Friend Sub InitVars()

    ' The columns are found by name, so any renamed or absent column leaves its field Nothing.
    m_dcfldDiscountTypeID = MyBase.Columns(FieldNamefldDiscountTypeID)
    m_dcfldDiscountTypeDescription = MyBase.Columns(FieldNamefldDiscountTypeDescription)
    m_dcfldDiscountTypeActive = MyBase.Columns(FieldNamefldDiscountTypeActive)
    m_dcfldDiscountTypePercentage = MyBase.Columns(FieldNamefldDiscountTypePercentage)
  End Sub


   ''' <remarks/>
   Private Sub InitClass()

    ' Only the percentage column accepts DBNull; the ID, description and active columns reject it
    ' when a row is added or changed.
    m_dcfldDiscountTypeID = New DataColumn(FieldNamefldDiscountTypeID, GetType(System.Int64), Nothing, System.Data.MappingType.Element)
    m_dcfldDiscountTypeID.AllowDBNull = false
    MyBase.Columns.Add(m_dcfldDiscountTypeID)

    m_dcfldDiscountTypeDescription = New DataColumn(FieldNamefldDiscountTypeDescription, GetType(System.String), Nothing, System.Data.MappingType.Element)
    m_dcfldDiscountTypeDescription.AllowDBNull = false
    MyBase.Columns.Add(m_dcfldDiscountTypeDescription)

    m_dcfldDiscountTypeActive = New DataColumn(FieldNamefldDiscountTypeActive, GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
    m_dcfldDiscountTypeActive.AllowDBNull = false
    MyBase.Columns.Add(m_dcfldDiscountTypeActive)

    m_dcfldDiscountTypePercentage = New DataColumn(FieldNamefldDiscountTypePercentage, GetType(System.Decimal), Nothing, System.Data.MappingType.Element)
    ' The nullable percentage matches the row's IsNull and SetNull helpers and the Nullable
    ' argument of ParamfldDiscountTypePercentage.
    m_dcfldDiscountTypePercentage.AllowDBNull = true
    MyBase.Columns.Add(m_dcfldDiscountTypePercentage)

  End Sub

#End Region

   Public Function NewDISCOUNTTYPERow() As clsDrDISCOUNTTYPE
    Return CType(Me.NewRow(), clsDrDISCOUNTTYPE)
   End Function

   ''' <summary>
   ''' NewRow calls this method, which is why every row of this table is a clsDrDISCOUNTTYPE.
   ''' </summary>
   Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
    Return New clsDrDISCOUNTTYPE(builder)
   End Function

   Protected Overrides Function GetRowType() As System.Type
    Return GetType(clsDrDISCOUNTTYPE)
   End Function

   ''' <summary>
   ''' The base notification runs first, and the typed event follows with the same row and action.
   ''' </summary>
   Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
    MyBase.OnRowChanged(e)
    RaiseEvent DISCOUNTTYPERowChanged(Me, New clsDtDISCOUNTTYPERowChangeEventArgs(CType(e.Row, clsDrDISCOUNTTYPE), e.Action))
   End Sub

   Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
    MyBase.OnRowChanging(e)
    RaiseEvent DISCOUNTTYPERowChanging(Me, New clsDtDISCOUNTTYPERowChangeEventArgs(CType(e.Row, clsDrDISCOUNTTYPE), e.Action))
   End Sub

   Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
    MyBase.OnRowDeleted(e)
    RaiseEvent DISCOUNTTYPERowDeleted(Me, New clsDtDISCOUNTTYPERowChangeEventArgs(CType(e.Row, clsDrDISCOUNTTYPE), e.Action))
   End Sub

   Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
    MyBase.OnRowDeleting(e)
    RaiseEvent DISCOUNTTYPERowDeleting(Me, New clsDtDISCOUNTTYPERowChangeEventArgs(CType(e.Row, clsDrDISCOUNTTYPE), e.Action))
   End Sub

   Public Sub RemoveDISCOUNTTYPERow(ByVal row As clsDrDISCOUNTTYPE)
    Me.Rows.Remove(row)
   End Sub

  End Class

#Region "AddDataRows"

   ''' <summary>
   ''' Each parameter becomes one "column = value" condition, named by the parameter name minus its
   ''' '@', and the conditions are joined with AND. For example, ParamfldDiscountTypeID(5) plus
   ''' ParamfldDiscountTypeActive(True) gives "fldDiscountTypeID = 5 AND fldDiscountTypeActive =
   ''' 'True'". With no parameters the filter is empty and Select returns every row.
   ''' </summary>
   Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtDISCOUNTTYPE, ByVal ParamArray aspParams As SqlParameter()) As clsDtDISCOUNTTYPE
      Dim dtDISCOUNTTYPE As clsDtDISCOUNTTYPE
      Using objPerformanceTrace As New TraceObject()
         Dim dtTempDataTable As clsDtDISCOUNTTYPE
         Try
            dtTempDataTable = New clsDtDISCOUNTTYPE ' Must be the strongly typed dataTable
            Dim lstConditions As New List(Of String)

            For Each spParam As SqlParameter In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               If TypeOf spParam.Value Is String Then
                  ' Single quotes are doubled to escape them inside the Select string literal;
                  ' O'Neil becomes 'O''Neil'.
                  lstConditions.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
               ElseIf TypeOf spParam.Value Is Boolean Then
                  lstConditions.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(CBool(spParam.Value)) & "'")
               ElseIf TypeOf spParam.Value Is Date Then
                  ' Dates are wrapped in # delimiters and formatted with the invariant culture, so
                  ' the current culture cannot change the day and month order.
                  lstConditions.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0}#", spParam.Value))
               ElseIf IsNumeric(spParam.Value) Then
                  ' Invariant number formatting keeps '.' as the decimal separator, for example
                  ' 12.5, whatever the thread culture is.
                  lstConditions.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
               ElseIf TypeOf spParam.Value Is Guid Then
                  lstConditions.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
               Else
                  ' A DBNull value, which ParamfldDiscountTypePercentage gives for a missing
                  ' percentage, ends up here. A Nothing value instead throws on GetType, and that
                  ' error is also wrapped by the Catch below.
                  Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & _
                  "' on field [" & spParam.ParameterName.Substring(1) & "]")
               End If
            Next
            Dim Rows = dtTable.Select(String.Join(" AND ", lstConditions.ToArray))
            If Not Rows Is Nothing Then
               For Each dr As clsDrDISCOUNTTYPE In Rows
                  ' ImportRow copies the values and row state into the new table and leaves the
                  ' source table unchanged.
                  dtTempDataTable.ImportRow(dr)
               Next
            End If
         Catch thex As System.Threading.ThreadAbortException
            Throw
         Catch ex As Exception
            objPerformanceTrace.Exception(ex)
            Throw New ApplicationException("clsDbDISCOUNTTYPE.LookupDataTableFromTable: Error filtering data in table ""DISCOUNTTYPE"": " & ex.Message, ex)
         End Try
         dtDISCOUNTTYPE = dtTempDataTable
      End Using
      Return dtDISCOUNTTYPE
   End Function

#End Region

  ''' <summary>
  ''' Each parameter name is "@" plus the column name, which is the form LookupDataTableFromTable
  ''' expects.
  ''' </summary>
  Friend Shared Function ParamfldDiscountTypeID(ByVal lngfldDiscountTypeID As Long) As SqlParameter
    Return New SqlParameter With {.ParameterName = "@fldDiscountTypeID", _
    .SqlDbType = SqlDbType.BigInt, .Value = lngfldDiscountTypeID}
  End Function

  Friend Shared Function ParamfldDiscountTypeDescription(ByVal strfldDiscountTypeDescription As String) As SqlParameter
    Return New SqlParameter With {.ParameterName = "@fldDiscountTypeDescription", _
    .SqlDbType = SqlDbType.VarChar, .Value = strfldDiscountTypeDescription}
  End Function

  Friend Shared Function LikeParamfldDiscountTypeDescription(ByVal strfldDiscountTypeDescription As String) As SqlParameter
    ' The text is wrapped in % wildcards and each literal % is escaped as [%] for a SQL LIKE
    ' pattern, so "10%" becomes "%10[%]%". A Nothing argument fails on Replace.
    Return New SqlParameter With {.ParameterName = "@fldDiscountTypeDescription", _
    .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldDiscountTypeDescription.Replace("%", "[%]") & "%"}
  End Function

  Friend Shared Function ParamfldDiscountTypeActive(ByVal blnfldDiscountTypeActive As Boolean) As SqlParameter
    Return New SqlParameter With {.ParameterName = "@fldDiscountTypeActive", _
    .SqlDbType = SqlDbType.Bit, .Value = blnfldDiscountTypeActive}
  End Function

  ''' <summary>
  ''' A missing value is sent as DBNull; any other value is typed as Money.
  ''' </summary>
  Friend Shared Function ParamfldDiscountTypePercentage(ByVal decfldDiscountTypePercentage As System.Nullable(Of Decimal)) As SqlParameter
    Dim objParam As New SqlParameter
    objParam.ParameterName = "@fldDiscountTypePercentage"
    objParam.SqlDbType = SqlDbType.Money
    If Not decfldDiscountTypePercentage.HasValue Then
      objParam.Value = DBNull.Value
    Else
      objParam.Value = decfldDiscountTypePercentage
    End If
    Return objParam
  End Function


  Public Class clsDrDISCOUNTTYPE
    Inherits DataRow

    ''' <summary>
    ''' The owning table is captured once at construction, and every property reads its column
    ''' objects from it.
    ''' </summary>
    Private m_dtDISCOUNTTYPE As clsDtDISCOUNTTYPE

    Friend Sub New(ByVal rb As DataRowBuilder)
      MyBase.New(rb)
      m_dtDISCOUNTTYPE = CType(Me.Table, clsDtDISCOUNTTYPE)
    End Sub

    Public Property fldDiscountTypeID() As Long
      Get
        Return CLng(Me(m_dtDISCOUNTTYPE.fldDiscountTypeIDColumn))
      End Get
      Set(ByVal value As Long)
        Me(m_dtDISCOUNTTYPE.fldDiscountTypeIDColumn) = value
      End Set
    End Property

    Public Property fldDiscountTypeDescription() As String
      Get
        Return CStr(Me(m_dtDISCOUNTTYPE.fldDiscountTypeDescriptionColumn))
      End Get
      Set(ByVal value As String)
        Me(m_dtDISCOUNTTYPE.fldDiscountTypeDescriptionColumn) = value
      End Set
    End Property

    Public Property fldDiscountTypeActive() As Boolean
      Get
        Return CBool(Me(m_dtDISCOUNTTYPE.fldDiscountTypeActiveColumn))
      End Get
      Set(ByVal value As Boolean)
        Me(m_dtDISCOUNTTYPE.fldDiscountTypeActiveColumn) = value
      End Set
    End Property

    ''' <summary>
    ''' Reading a DBNull percentage makes CDec throw InvalidCastException, which is rethrown as
    ''' StrongTypingException. Callers should check IsfldDiscountTypePercentageNull first.
    ''' </summary>
    Public Property fldDiscountTypePercentage() As Decimal
      Get
        Try
          Return CDec(Me(m_dtDISCOUNTTYPE.fldDiscountTypePercentageColumn))
        Catch ex As InvalidCastException
          Throw New StrongTypingException("The value for column 'fldDiscountTypePercentage' in table 'dtDataTable' is DBNull.", ex)
        End Try
      End Get
      Set(ByVal value As Decimal)
        Me(m_dtDISCOUNTTYPE.fldDiscountTypePercentageColumn) = value
      End Set
    End Property

    Public Function IsfldDiscountTypePercentageNull() As Boolean
      Return Me.IsNull(m_dtDISCOUNTTYPE.fldDiscountTypePercentageColumn)
    End Function

    Public Sub SetfldDiscountTypePercentageNull()
      Me(m_dtDISCOUNTTYPE.fldDiscountTypePercentageColumn) = Convert.DBNull
    End Sub

  End Class

  ''' <summary>
  ''' Carries the typed row and the DataRowAction passed on from the base row event.
  ''' </summary>
  Public Class clsDtDISCOUNTTYPERowChangeEventArgs
    Inherits EventArgs

    Private eventRow As clsDrDISCOUNTTYPE
    Private eventAction As DataRowAction

    Public Sub New(ByVal row As clsDrDISCOUNTTYPE, ByVal action As DataRowAction)
      eventRow = row
      eventAction = action
    End Sub

    Public ReadOnly Property Row() As clsDrDISCOUNTTYPE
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

End Class
