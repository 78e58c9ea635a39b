' Holds the data-access helpers for the PRODUCTTYPE table: a SQL delete, in-memory lookups over a
' loaded table, factories for typed SqlParameter objects, and a typed DataTable/DataRow pair. The
' factories are the intended input to the other methods, because Delete and both lookups work out
' the column name from the parameter name with its '@' removed. Delete binds the values as real
' SQL parameters. The lookups can't bind, so they write each value into a DataTable.Select filter
' as a literal. Every data method runs inside a modPerformance.TraceObject, passes failures to it
' and rethrows them.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPRODUCTTYPE

  #Region " Data methods "


    ''' <summary>
    ''' Deletes records from table [PRODUCTTYPE].
    ''' </summary>
    ''' <param name="scConnection">Connection to be used when deleting records from SQL table</param>
    ''' <param name="stTransaction">The transaction to be associated with the command</param>
    ''' <param name="aspParams">List of parameters to filter records to delete</param>
    ''' <remarks>If no parameter list is provided, all records will be deleted</remarks>
    Friend Overloads Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
      ' The TraceObject spans the whole operation so that both catch blocks below can pass their
      ' exception to it before rethrowing.
      Using objPerformance As New modPerformance.TraceObject
        Try
          Dim lstrWhere As New List(Of String)
          Dim lstrCommand As String
          Dim lparam As SqlParameter

          lstrCommand = ("DELETE FROM [PRODUCTTYPE]")

          ' Build SQL where statement
          For Each lparam In aspParams
            ' The column name is derived from the parameter name, so a name without '@' is
            ' rejected before any SQL is built. The throw happens inside the Try, so the caller
            ' receives it wrapped by the general catch below.
            If (lparam.ParameterName.StartsWith("@") = False) Then
              Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lparam.ParameterName)
            End If

            ' Trim removes every leading and trailing '@', so "@fldProductTypeID" gives
            ' "[fldProductTypeID] = @fldProductTypeID". Only the name reaches the SQL text; the
            ' value is bound later through the parameter collection.
            lstrWhere.Add("[" & lparam.ParameterName.Trim(CChar("@")) & "] = " & lparam.ParameterName)
          Next

          ' Append where clause
          If (lstrWhere.Count > 0) Then
            ' Conditions are joined with AND, so every parameter must match. With no parameters no
            ' WHERE is appended, and every row in the table is deleted.
            lstrCommand = (lstrCommand & " WHERE " & Join(lstrWhere.ToArray(), " AND "))
          End If

          ' Create command object
          Using sCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(lstrCommand, scConnection, stTransaction)
            ' The command gets five seconds; a delete that takes longer raises a SqlException,
            ' which the general catch wraps.
            sCommand.CommandTimeout = 5

            ' Add parameters to command object
            sCommand.Parameters.AddRange(aspParams)

            ' Execute statment
            sCommand.ExecuteNonQuery()
          End Using
        Catch tae As Threading.ThreadAbortException
          ' A thread abort is reported and rethrown unchanged rather than wrapped, so it keeps its
          ' special runtime handling.
          objPerformance.Exception(tae)
          Throw
        Catch ex As Exception
          objPerformance.Exception(ex)
          ' Every other failure, including the missing-'@' check, is wrapped with the table name
          ' prefixed to the message and the original kept as InnerException.
          Throw New ApplicationException("clsDbPRODUCTTYPE.Delete: Error deleting data from table ""PRODUCTTYPE"": " & ex.Message, ex)
        End Try
      End Using
    End Sub

    ' Local function to retrieve specific row from disconnected data set
    Friend Overloads Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtPRODUCTTYPE, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrPRODUCTTYPE
      ' Returns the first row of an already loaded table that matches every parameter, or Nothing.
      ' DataTable.Select can't take parameters, so each value is turned into a literal of the
      ' Select expression language.
      Using objPerformance As New modPerformance.TraceObject
        Dim lstrWhere As New List(Of String)

        Try
          Dim lparam As SqlParameter
          Dim ldrRows() As clsDrPRODUCTTYPE

          ' Build SQL where statement
          For Each lparam In aspParams
            If (lparam.ParameterName.StartsWith("@") = False) Then
              Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lparam.ParameterName)
            End If

            ' Strings are quoted and embedded quotes doubled, so O'Neil becomes
            ' fldProductTypeDescription = 'O''Neil'. Substring(1) drops only the first character,
            ' so a doubled '@' leaves one in the column name here, unlike Trim in Delete.
            If TypeOf lparam.Value Is String Then
              lstrWhere.Add(lparam.ParameterName.Substring(1) & " = '" & (CStr(lparam.Value).Replace("'", "''")) & "'")

            ElseIf TypeOf lparam.Value Is Boolean Then
              ' Booleans are tested before the numeric check so that they become the literals True
              ' or False, which the Select parser accepts.
              lstrWhere.Add(lparam.ParameterName.Substring(1) & " = " & CBool(lparam.Value))

            ElseIf TypeOf lparam.Value Is Date Then
              ' Dates are wrapped in # delimiters and formatted with the invariant culture, so the
              ' month/day order the Select parser expects doesn't depend on the current culture.
              lstrWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, lparam.ParameterName.Substring(1) & " = #{0}#", lparam.Value))

            ElseIf IsNumeric(lparam.Value) Then
              ' Numbers are formatted with the invariant culture so that 2.5 is always written as
              ' "2.5", never with a comma as the decimal separator.
              lstrWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, lparam.ParameterName.Substring(1) & " = {0}", lparam.Value))

            ElseIf TypeOf lparam.Value Is Guid Then
              ' A Guid is written in its ToString form inside quotes, and Select converts it when
              ' comparing it with the column.
              lstrWhere.Add(lparam.ParameterName.Substring(1) & " = '" & lparam.Value.ToString() & "'")

            Else
              ' Any other value type ends up here. This includes the DBNull that the nullable
              ' parameter factories produce for Nothing, so a NULL can't be looked up this way.
              Throw New ApplicationException("Cannot select by data type '" & lparam.Value.GetType().ToString() & "' on field [" & lparam.ParameterName.Substring(1) & "]")

            End If
          Next

          ' Get rows matching filter
          ldrRows = CType(dtTable.Select(String.Join(" AND ", lstrWhere.ToArray())), clsDrPRODUCTTYPE())

          ' If no rows returned, return null value
          If (ldrRows Is Nothing) OrElse (ldrRows.Length = 0) Then
            ' The cast just above works because GetRowType makes Select return a clsDrPRODUCTTYPE
            ' array. A filter with no conditions is the empty string, which Select treats as
            ' matching every row.
            Return Nothing
          End If

          ' Of several matches, only the first in the order Select returns is given back.
          Return ldrRows(0)

        Catch tae As Threading.ThreadAbortException
          ' Unlike Delete, a thread abort is rethrown here without being reported to the
          ' TraceObject.
          Throw
        Catch ex As Exception
          objPerformance.Exception(ex)
          ' Other failures, including an unsupported value type or a bad column name in the
          ' filter, are wrapped with the table name and the original kept as InnerException.
          Throw New ApplicationException("clsDbPRODUCTTYPE.LookupDataRowFromTable: Error filtering data in table ""PRODUCTTYPE"": " & ex.Message, ex)
        End Try
      End Using
    End Function

    ' Local function to retrieve specific rows from disconnected data set
    Friend Overloads Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtPRODUCTTYPE, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPRODUCTTYPE
      ' Uses the same filter translation as LookupDataRowFromTable but returns every match in a
      ' new table instead of only the first.
      Using objPerformance As New modPerformance.TraceObject
        Dim lstrWhere As New List(Of String)
        Dim dtReturn As clsDtPRODUCTTYPE
        Dim ldrRows() As clsDrPRODUCTTYPE
        Dim lparam As SqlParameter
        Dim ldrRow As clsDrPRODUCTTYPE

        Try
          ' The result table is created before filtering, so no match gives an empty table rather
          ' than Nothing.
          dtReturn = New clsDtPRODUCTTYPE

          ' Build SQL where statement
          For Each lparam In aspParams
            If (lparam.ParameterName.StartsWith("@") = False) Then
              Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lparam.ParameterName)
            End If

            If TypeOf lparam.Value Is String Then
              lstrWhere.Add(lparam.ParameterName.Substring(1) & " = '" & (CStr(lparam.Value).Replace("'", "''")) & "'")

            ElseIf TypeOf lparam.Value Is Boolean Then
              lstrWhere.Add(lparam.ParameterName.Substring(1) & " = " & CBool(lparam.Value))

            ElseIf TypeOf lparam.Value Is Date Then
              lstrWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, lparam.ParameterName.Substring(1) & " = #{0}#", lparam.Value))

            ElseIf IsNumeric(lparam.Value) Then
              lstrWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, lparam.ParameterName.Substring(1) & " = {0}", lparam.Value))

            ElseIf TypeOf lparam.Value Is Guid Then
              lstrWhere.Add(lparam.ParameterName.Substring(1) & " = '" & lparam.Value.ToString() & "'")

            Else
              Throw New ApplicationException("Cannot select by data type '" & lparam.Value.GetType().ToString() & "' on field [" & lparam.ParameterName.Substring(1) & "]")

            End If
          Next

          ' Get rows matching filter
          ldrRows = CType(dtTable.Select(String.Join(" AND ", lstrWhere.ToArray())), clsDrPRODUCTTYPE())

          ' Copy rows to return table
          If (ldrRows IsNot Nothing) Then
            For Each ldrRow In ldrRows
              ' ImportRow copies the values and row state into dtReturn and leaves the row in
              ' dtTable, so edits to the returned rows don't change the source table.
              dtReturn.ImportRow(ldrRow)
            Next
          End If

        Catch tae As Threading.ThreadAbortException
          Throw
        Catch ex As Exception
          objPerformance.Exception(ex)
          Throw New ApplicationException("clsDbPRODUCTTYPE.LookupDataTableFromTable: Error filtering data in table ""PRODUCTTYPE"": " & ex.Message, ex)
        End Try

        Return dtReturn
      End Using
    End Function


#End Region 


#Region " Parameter methods "


    ''' <summary>
    ''' Returns SQL parameter for ''fldProductTypeID'' field
    ''' </summary>
    ''' <param name="intfldProductTypeID">Value to be added to parameter</param>
    ''' <returns>SQL parameter</returns>
    ''' <remarks></remarks>
    Friend Shared Function ParamfldProductTypeID(ByVal intfldProductTypeID As Integer) As SqlClient.SqlParameter
      ' The name must be '@' plus the exact column name, because Delete and the lookups derive the
      ' column from it.
      Dim lparam As New SqlClient.SqlParameter

      lparam.ParameterName = "@fldProductTypeID"
      lparam.SqlDbType = SqlDbType.Int
      lparam.Value = intfldProductTypeID

      Return lparam
    End Function

    ''' <summary>
    ''' Returns SQL parameter for ''fldProductTypeDescription'' field
    ''' </summary>
    ''' <param name="strfldProductTypeDescription">Value to be added to parameter</param>
    ''' <returns>SQL parameter</returns>
    ''' <remarks></remarks>
    Friend Shared Function ParamfldProductTypeDescription(ByVal strfldProductTypeDescription As String) As SqlClient.SqlParameter
      Dim lparam As New SqlClient.SqlParameter

      lparam.ParameterName = "@fldProductTypeDescription"
      ' The string is stored as given; the lookups escape quotes themselves, and Delete binds it
      ' without changing it.
      lparam.SqlDbType = SqlDbType.VarChar
      lparam.Value = strfldProductTypeDescription

      Return lparam
    End Function

    ''' <summary>
    ''' Keeps the same parameter name as the equality factory, so Delete and the lookups still
    ''' compare with '='. The wildcards only act where the command text uses LIKE. For example,
    ''' "abc" becomes "%abc%" and "50%" becomes "%50[%]%", so a percent sign in the input is matched
    ''' literally by SQL Server. A Nothing argument makes Replace throw a NullReferenceException.
    ''' </summary>
    Friend Overloads Shared Function LikeParamfldProductTypeDescription(ByVal strfldProductTypeDescription As String) As SqlClient.SqlParameter
      Dim lparam As New SqlClient.SqlParameter

      lparam.ParameterName = "@fldProductTypeDescription"
      lparam.SqlDbType = SqlDbType.VarChar
      lparam.Value = "%" & strfldProductTypeDescription.Replace("%", "[%]") & "%"

      Return lparam
    End Function

    ''' <summary>
    ''' Returns SQL parameter for ''fldProductTypeActive'' field
    ''' </summary>
    ''' <param name="blnfldProductTypeActive">Value to be added to parameter</param>
    ''' <returns>SQL parameter</returns>
    ''' <remarks></remarks>
    Friend Shared Function ParamfldProductTypeActive(ByVal blnfldProductTypeActive As Boolean) As SqlClient.SqlParameter
      Dim lparam As New SqlClient.SqlParameter

      lparam.ParameterName = "@fldProductTypeActive"
      lparam.SqlDbType = SqlDbType.Bit
      lparam.Value = blnfldProductTypeActive

      Return lparam
    End Function

    ''' <summary>
    ''' Returns SQL parameter for ''fldProductTypeOrder'' field
    ''' </summary>
    ''' <param name="intfldProductTypeOrder">Value to be added to parameter</param>
    ''' <returns>SQL parameter</returns>
    ''' <remarks></remarks>
    Friend Shared Function ParamfldProductTypeOrder(ByVal intfldProductTypeOrder As Integer?) As SqlClient.SqlParameter
      Dim lparam As New SqlClient.SqlParameter

      lparam.ParameterName = "@fldProductTypeOrder"
      lparam.SqlDbType = SqlDbType.Int
      ' Nothing is sent as DBNull so that SQL Server stores NULL. In Delete, "= NULL" matches no
      ' rows under the default ANSI_NULLS setting, and the lookups reject DBNull.
      If (intfldProductTypeOrder Is Nothing) Then
        lparam.Value = DBNull.Value
      Else
        lparam.Value = intfldProductTypeOrder
      End If

      Return lparam
    End Function

    ''' <summary>
    ''' Returns SQL parameter for ''fldProductTypeIsSubOp'' field
    ''' </summary>
    ''' <param name="blnfldProductTypeIsSubOp">Value to be added to parameter</param>
    ''' <returns>SQL parameter</returns>
    ''' <remarks></remarks>
    Friend Shared Function ParamfldProductTypeIsSubOp(ByVal blnfldProductTypeIsSubOp As Boolean?) As SqlClient.SqlParameter
      Dim lparam As New SqlClient.SqlParameter

      lparam.ParameterName = "@fldProductTypeIsSubOp"
      lparam.SqlDbType = SqlDbType.Bit
      ' Uses the same Nothing-to-DBNull mapping as the order parameter, for a nullable bit column.
      If (blnfldProductTypeIsSubOp Is Nothing) Then
        lparam.Value = DBNull.Value
      Else
        lparam.Value = blnfldProductTypeIsSubOp
      End If

      Return lparam
    End Function


#End Region 


#Region " DataTable "


    ''' <summary>
    ''' Represents a table of records that have been loaded from the database
    ''' </summary>
    ''' <remarks></remarks>
    Public Class clsDtPRODUCTTYPE
      Inherits TypedTableBase(Of clsDrPRODUCTTYPE)

      ' Table columns
      Private m_dcfldProductTypeID As DataColumn
      ''' <summary>
      ''' The column fields are built by InitClass for a new table and re-bound by InitVars after
      ''' Clone or deserialization; the column properties below return them.
      ''' </summary>
      Private m_dcfldProductTypeDescription As DataColumn
      Private m_dcfldProductTypeActive As DataColumn
      Private m_dcfldProductTypeOrder As DataColumn
      Private m_dcfldProductTypeIsSubOp As DataColumn

      ' Class methods


      Public Sub New()
        ' The table name is set first. InitClass then creates the five columns between BeginInit
        ' and EndInit.
        MyBase.New()

        Me.TableName = "PRODUCTTYPE"

        BeginInit()
        InitClass()
        EndInit()
      End Sub

      ''' <summary>
      ''' Copies only the settings that differ from the source table's DataSet, so the source table
      ''' must belong to a DataSet. This constructor doesn't create columns or call InitVars.
      ''' </summary>
      Friend Sub New(ByVal table As DataTable)
        MyBase.New()

        Me.TableName = table.TableName

        If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then Me.CaseSensitive = table.CaseSensitive
        If (table.Locale.ToString() <> table.DataSet.Locale.ToString()) Then Me.Locale = table.Locale
        If (table.Namespace <> table.DataSet.Namespace) Then Me.Namespace = table.Namespace

        Me.Prefix = table.Prefix
        Me.MinimumCapacity = table.MinimumCapacity
      End Sub

      ''' <summary>
      ''' The base constructor restores the columns from the serialized data, and InitVars then
      ''' re-binds the column fields to them by name.
      ''' </summary>
      Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)

        InitVars()
      End Sub


      ' Column properties

      Public ReadOnly Property fldProductTypeIDColumn() As DataColumn
        Get
          Return m_dcfldProductTypeID
        End Get
      End Property

      Public ReadOnly Property fldProductTypeDescriptionColumn() As DataColumn
        Get
          Return m_dcfldProductTypeDescription
        End Get
      End Property

      Public ReadOnly Property fldProductTypeActiveColumn() As DataColumn
        Get
          Return m_dcfldProductTypeActive
        End Get
      End Property

      Public ReadOnly Property fldProductTypeOrderColumn() As DataColumn
        Get
          Return m_dcfldProductTypeOrder
        End Get
      End Property

      Public ReadOnly Property fldProductTypeIsSubOpColumn() As DataColumn
        Get
          Return m_dcfldProductTypeIsSubOp
        End Get
      End Property


      ' Table properties

      Public ReadOnly Property Count() As Integer
        Get
          ' Rows.Count includes rows marked Deleted until AcceptChanges removes them.
          Return Me.Rows.Count
        End Get
      End Property


      ' Table indexer

      Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrPRODUCTTYPE
        Get
          ' The cast holds because NewRowFromBuilder creates every row of this table as a
          ' clsDrPRODUCTTYPE.
          Return CType(Me.Rows(index), clsDrPRODUCTTYPE)
        End Get
      End Property


      ' Table methods

      Public Event PRODUCTTYPERowChanging As PRODUCTTYPERowChangeEventHandler

      Public Event PRODUCTTYPERowChanged As PRODUCTTYPERowChangeEventHandler

      Public Event PRODUCTTYPERowDeleting As PRODUCTTYPERowChangeEventHandler

      Public Event PRODUCTTYPERowDeleted As PRODUCTTYPERowChangeEventHandler

      Public Overloads Sub AddPRODUCTTYPERow(ByVal row As clsDrPRODUCTTYPE)
        Me.Rows.Add(row)
      End Sub

      ''' <summary>
      ''' The values go into ItemArray in the column order set by InitClass. The order and sub-op
      ''' arguments are not nullable here, so a NULL for those columns has to be set on a row from
      ''' NewPRODUCTTYPERow instead. Rows.Add rejects Nothing in a column that doesn't allow nulls.
      ''' </summary>
      Public Overloads Function AddPRODUCTTYPERow(ByVal fldProductTypeID As Integer, ByVal fldProductTypeDescription As String, ByVal fldProductTypeActive As Boolean, ByVal fldProductTypeOrder As Integer, ByVal fldProductTypeIsSubOp As Boolean) As clsDrPRODUCTTYPE
        Dim rowclsDrPRODUCTTYPE As clsDrPRODUCTTYPE
        Dim columnValuesArray() As Object = New Object() {fldProductTypeID, fldProductTypeDescription, fldProductTypeActive, fldProductTypeOrder, fldProductTypeIsSubOp}

        rowclsDrPRODUCTTYPE = CType(Me.NewRow(), clsDrPRODUCTTYPE)
        rowclsDrPRODUCTTYPE.ItemArray = columnValuesArray

        Me.Rows.Add(rowclsDrPRODUCTTYPE)

        Return rowclsDrPRODUCTTYPE
      End Function

      Public Overrides Function Clone() As DataTable
        Dim dtPRODUCTTYPE As clsDtPRODUCTTYPE

        ' The base Clone creates the new table through CreateInstance. InitVars then points the
        ' column fields at the clone's own columns rather than this table's.
        dtPRODUCTTYPE = CType(MyBase.Clone(), clsDtPRODUCTTYPE)
        dtPRODUCTTYPE.InitVars()

        Return dtPRODUCTTYPE
      End Function

      Protected Overrides Function CreateInstance() As DataTable
        Return New clsDtPRODUCTTYPE()
      End Function

      Friend Sub InitVars()
        ' Each column is found by name; a name missing from Columns leaves its field Nothing, and
        ' the typed row accessors then fail.
        m_dcfldProductTypeID = MyBase.Columns(FieldNamefldProductTypeID)
        m_dcfldProductTypeDescription = MyBase.Columns(FieldNamefldProductTypeDescription)
        m_dcfldProductTypeActive = MyBase.Columns(FieldNamefldProductTypeActive)
        m_dcfldProductTypeOrder = MyBase.Columns(FieldNamefldProductTypeOrder)
        m_dcfldProductTypeIsSubOp = MyBase.Columns(FieldNamefldProductTypeIsSubOp)
      End Sub

      Private Sub InitClass()
        ' ID, description and active are non-nullable. Order and sub-op allow DBNull, which
        ' matches their nullable parameter factories.
        m_dcfldProductTypeID = New DataColumn(FieldNamefldProductTypeID, GetType(System.Int32), Nothing, System.Data.MappingType.Element)
        m_dcfldProductTypeID.AllowDBNull = False
        MyBase.Columns.Add(m_dcfldProductTypeID)

        m_dcfldProductTypeDescription = New DataColumn(FieldNamefldProductTypeDescription, GetType(System.String), Nothing, System.Data.MappingType.Element)
        m_dcfldProductTypeDescription.AllowDBNull = False
        MyBase.Columns.Add(m_dcfldProductTypeDescription)

        m_dcfldProductTypeActive = New DataColumn(FieldNamefldProductTypeActive, GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
        m_dcfldProductTypeActive.AllowDBNull = False
        MyBase.Columns.Add(m_dcfldProductTypeActive)

        m_dcfldProductTypeOrder = New DataColumn(FieldNamefldProductTypeOrder, GetType(System.Int32), Nothing, System.Data.MappingType.Element)
        m_dcfldProductTypeOrder.AllowDBNull = True
        MyBase.Columns.Add(m_dcfldProductTypeOrder)

        m_dcfldProductTypeIsSubOp = New DataColumn(FieldNamefldProductTypeIsSubOp, GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
        m_dcfldProductTypeIsSubOp.AllowDBNull = True
        MyBase.Columns.Add(m_dcfldProductTypeIsSubOp)
      End Sub

      Public Function NewPRODUCTTYPERow() As clsDrPRODUCTTYPE
        Return CType(Me.NewRow(), clsDrPRODUCTTYPE)
      End Function

      Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
        ' NewRow calls this, so every row added through NewRow, NewPRODUCTTYPERow or
        ' AddPRODUCTTYPERow is typed.
        Return New clsDrPRODUCTTYPE(builder)
      End Function

      Protected Overrides Function GetRowType() As System.Type
        ' Select and other row arrays are created with this element type, which is what lets the
        ' lookups cast to clsDrPRODUCTTYPE().
        Return GetType(clsDrPRODUCTTYPE)
      End Function

      Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
        ' The base handler runs first so that untyped RowChanged subscribers see the change. The
        ' typed event is raised only when PRODUCTTYPERowChangedEvent, the event's backing
        ' delegate, has handlers.
        MyBase.OnRowChanged(e)

        If (Not PRODUCTTYPERowChangedEvent Is Nothing) Then
          RaiseEvent PRODUCTTYPERowChanged(Me, New clsDtPRODUCTTYPERowChangeEventArgs(CType(e.Row, clsDrPRODUCTTYPE), e.Action))
        End If
      End Sub

      Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
        MyBase.OnRowChanging(e)

        If (Not PRODUCTTYPERowChangingEvent Is Nothing) Then
          ' Raised before the change is committed, so a handler that throws here stops the change.
          RaiseEvent PRODUCTTYPERowChanging(Me, New clsDtPRODUCTTYPERowChangeEventArgs(CType(e.Row, clsDrPRODUCTTYPE), e.Action))
        End If
      End Sub

      Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
        MyBase.OnRowDeleted(e)

        If (Not PRODUCTTYPERowDeletedEvent Is Nothing) Then
          ' Follows the same pattern for deletions: the base event first, then the typed one when
          ' it has handlers.
          RaiseEvent PRODUCTTYPERowDeleted(Me, New clsDtPRODUCTTYPERowChangeEventArgs(CType(e.Row, clsDrPRODUCTTYPE), e.Action))
        End If
      End Sub

      Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
        MyBase.OnRowDeleting(e)

        If (Not PRODUCTTYPERowDeletingEvent Is Nothing) Then
          ' A handler that throws during deleting stops the row from being marked Deleted.
          RaiseEvent PRODUCTTYPERowDeleting(Me, New clsDtPRODUCTTYPERowChangeEventArgs(CType(e.Row, clsDrPRODUCTTYPE), e.Action))
        End If
      End Sub

      Public Sub RemovePRODUCTTYPERow(ByVal row As clsDrPRODUCTTYPE)
        ' Rows.Remove takes the row out of the table entirely instead of marking it Deleted, so no
        ' Deleted state remains in the table.
        Me.Rows.Remove(row)
      End Sub

      ''' <summary>
      ''' The typed events raise the row as clsDrPRODUCTTYPE inside
      ''' clsDtPRODUCTTYPERowChangeEventArgs, so handlers need no cast.
      ''' </summary>
      Public Delegate Sub PRODUCTTYPERowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPRODUCTTYPERowChangeEventArgs)

    End Class


#End Region


#Region " DataRow "


    ''' <summary>
    ''' Represents a record that has been loaded from the database
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class clsDrPRODUCTTYPE
      Inherits DataRow

      ' Local copy of parent table


      ' Class methods


      Friend Sub New(ByVal rb As DataRowBuilder)
        MyBase.New(rb)

        ' The owning table is cached as the typed table so that the accessors can reach its column
        ' objects without casting on every call.
        Me.m_dtPRODUCTTYPE = CType(Me.Table, clsDtPRODUCTTYPE)
      End Sub


      ' Column getters/setters

      ''' <summary>
      '''  Gets or sets value associated with the [fldProductTypeID] field
      ''' </summary>
      ''' <remarks>Type: [int], not null</remarks>
      Public Property fldProductTypeID() As Integer
        Get
          ' Reads the current version through the column object; reading a row marked Deleted
          ' raises DeletedRowInaccessibleException.
          Return CType(Me(Me.m_dtPRODUCTTYPE.fldProductTypeIDColumn), Integer)
        End Get
        Set(ByVal value As Integer)
          ' Writing through the DataRow indexer raises the table's change events and marks the row
          ' Modified.
          Me(Me.m_dtPRODUCTTYPE.fldProductTypeIDColumn) = value
        End Set
      End Property


    End Class


#End Region


End Class
