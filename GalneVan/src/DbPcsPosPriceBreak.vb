' Maps rows of the PosPriceBreak table to objects that track whether they are new or edited, and
' writes them back either one record at a time or in bulk. Single records use parameterised
' INSERT, UPDATE and DELETE commands whose parameter order must match the SetParams methods. Bulk
' calls create a #Source temp table on the connection and bulk-copy the records into it. They then
' run one MERGE or joined DELETE against the real table, count the actions it outputs, and drop
' #Source again. Reads build a SELECT whose column order matches the positional reader
' constructor, and every command runs on the caller's connection and optional transaction.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Data.SqlClient

''' <summary>
''' Each instance holds one row. m_blnIsNew decides between INSERT and UPDATE on save. m_blnIsDirty
''' records whether any column property other than PriceBreakID has changed since the record was
''' loaded or last saved.
''' </summary>
Public Class DbPcsPosPriceBreak
    Implements INotifyPropertyChanged

#Region " CLASS CONSTANTS "

    ''' <summary>
    ''' CommandTimeout is measured in seconds, so 30 lets a command run 30 seconds
    ''' before it is cancelled.
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30
    ''' <summary>
    ''' Name of the extra bit column carried in the bulk-merge DataTable and in #Source. The MERGE
    ''' updates a matched row only when this column is 1, and it must stay spelled the same as the
    ''' column in the CREATE TABLE text.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

#End Region

#Region " PROPERTY CHANGED HANDLING "

    ''' <summary>
    ''' Raised by every property setter, but only when the value actually changes, so bound code
    ''' sees one notification per real edit.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#End Region

#Region " RECORD PROPERTIES "

    ''' <summary>
    ''' Primary key. A new object gets a fresh GUID; a loaded one takes the value from the reader.
    ''' </summary>
    Private m_gPriceBreakID As Guid
    Private m_strName As String
    Private m_intCategoryID As Nullable(Of Integer)
    Private m_intTypeID As Nullable(Of Integer)
    Private m_intLocationID As Nullable(Of Integer)
    Private m_strGrade As String
    Private m_strPackage As String
    Private m_intShelfSize As Nullable(Of Integer)
    ''' <summary>
    ''' Both dates are optional: DBNull loads as Nothing, and Nothing is saved as SQL NULL.
    ''' </summary>
    Private m_dStartDate As Nullable(Of Date)
    Private m_dEndDate As Nullable(Of Date)
    Private m_strAvailableDays As String
    Private m_blnActive As Boolean

    ''' <summary>
    ''' True only for objects made by the parameterless constructor. Save then inserts instead of
    ''' updating, and Delete sends nothing.
    ''' </summary>
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by every setter except PriceBreakID's when the value changes, and cleared after a
    ''' successful save. Its value is also uploaded as __MODIFIED__ during bulk merges.
    ''' </summary>
    Private m_blnIsDirty As Boolean

    Public Property PriceBreakID As Guid
        Get
            Return m_gPriceBreakID
        End Get
        Set(ByVal value As Guid)
            ' Changing the key raises PropertyChanged but does not mark the record dirty, so on a
            ' loaded record Save issues no UPDATE for this change alone. If another field is also
            ' changed, the UPDATE targets the row with the new key.
            If Not Object.Equals(m_gPriceBreakID, value) Then
                m_gPriceBreakID = value
                RaisePropertyChanged("PriceBreakID")
            End If
        End Set
    End Property

    Public Property Name As String
        Get
            Return m_strName
        End Get
        Set(ByVal value As String)
            ' Object.Equals compares strings by value and case-sensitively, so "abc" to "ABC"
            ' counts as a change, while Nothing to Nothing does not.
            If Not Object.Equals(m_strName, value) Then
                m_strName = value
                m_blnIsDirty = True
                RaisePropertyChanged("Name")
            End If
        End Set
    End Property

    Public Property CategoryID As Nullable(Of Integer)
        Get
            Return m_intCategoryID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' The nullable is boxed for the comparison: two empty values are equal and no event
            ' fires, while 5 to Nothing counts as a change.
            If Not Object.Equals(m_intCategoryID, value) Then
                m_intCategoryID = value
                m_blnIsDirty = True
                RaisePropertyChanged("CategoryID")
            End If
        End Set
    End Property

    Public Property TypeID As Nullable(Of Integer)
        Get
            Return m_intTypeID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            If Not Object.Equals(m_intTypeID, value) Then
                m_intTypeID = value
                m_blnIsDirty = True
                RaisePropertyChanged("TypeID")
            End If
        End Set
    End Property

    Public Property LocationID As Nullable(Of Integer)
        Get
            Return m_intLocationID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            If Not Object.Equals(m_intLocationID, value) Then
                m_intLocationID = value
                m_blnIsDirty = True
                RaisePropertyChanged("LocationID")
            End If
        End Set
    End Property

    Public Property Grade As String
        Get
            Return m_strGrade
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strGrade, value) Then
                m_strGrade = value
                m_blnIsDirty = True
                RaisePropertyChanged("Grade")
            End If
        End Set
    End Property

    Public Property Package As String
        Get
            Return m_strPackage
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strPackage, value) Then
                m_strPackage = value
                m_blnIsDirty = True
                RaisePropertyChanged("Package")
            End If
        End Set
    End Property

    Public Property ShelfSize As Nullable(Of Integer)
        Get
            Return m_intShelfSize
        End Get
        Set(ByVal value As Nullable(Of Integer))
            If Not Object.Equals(m_intShelfSize, value) Then
                m_intShelfSize = value
                m_blnIsDirty = True
                RaisePropertyChanged("ShelfSize")
            End If
        End Set
    End Property

    Public Property StartDate As Nullable(Of Date)
        Get
            Return m_dStartDate
        End Get
        Set(ByVal value As Nullable(Of Date))
            If Not Object.Equals(m_dStartDate, value) Then
                m_dStartDate = value
                m_blnIsDirty = True
                RaisePropertyChanged("StartDate")
            End If
        End Set
    End Property

    Public Property EndDate As Nullable(Of Date)
        Get
            Return m_dEndDate
        End Get
        Set(ByVal value As Nullable(Of Date))
            If Not Object.Equals(m_dEndDate, value) Then
                m_dEndDate = value
                m_blnIsDirty = True
                RaisePropertyChanged("EndDate")
            End If
        End Set
    End Property

    Public Property AvailableDays As String
        Get
            Return m_strAvailableDays
        End Get
        Set(ByVal value As String)
            ' The value is passed through as an opaque string; its format is not checked here.
            If Not Object.Equals(m_strAvailableDays, value) Then
                m_strAvailableDays = value
                m_blnIsDirty = True
                RaisePropertyChanged("AvailableDays")
            End If
        End Set
    End Property

    Public Property Active As Boolean
        Get
            Return m_blnActive
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(m_blnActive, value) Then
                m_blnActive = value
                m_blnIsDirty = True
                RaisePropertyChanged("Active")
            End If
        End Set
    End Property

#End Region

#Region " FIELD NAMES "

    ''' <summary>
    ''' Bracket-quoted column names in the same order as the positional reader constructor, the
    ''' parameter indexes in SetParamsInsert and the column list in CreateSelect.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields() As String = { _
     "[PriceBreakID]", _
     "[Name]", _
     "[CategoryID]", _
     "[TypeID]", _
     "[LocationID]", _
     "[Grade]", _
     "[Package]", _
     "[ShelfSize]", _
     "[StartDate]", _
     "[EndDate]", _
     "[AvailableDays]", _
     "[Active]"}

#End Region

#Region " FIELD ORDINALS "

    ''' <summary>
    ''' Resolves each column's position in a reader by name once, so rows from queries with another
    ''' column order or only some of the columns can still be loaded.
    ''' </summary>
    Public NotInheritable Class Ordinals
        Public FieldPriceBreakID As Integer
        Public FieldName As Integer
        Public FieldCategoryID As Integer
        Public FieldTypeID As Integer
        Public FieldLocationID As Integer
        Public FieldGrade As Integer
        Public FieldPackage As Integer
        Public FieldShelfSize As Integer
        Public FieldStartDate As Integer
        Public FieldEndDate As Integer
        Public FieldAvailableDays As Integer
        Public FieldActive As Integer

        ''' <summary>
        ''' Names are compared lower-cased, so matching ignores case. strFieldPrefix is prepended
        ''' before the lookup; for example, prefix "pb_" makes FieldName the index of a column
        ''' called pb_name or PB_Name.
        ''' </summary>
        Public Sub New(ByVal drReader As SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
            Dim lstNames As New List(Of String)

            ' Collects every column name in reader order, so that IndexOf returns the reader's own
            ' ordinal.
            For intIndex As Integer = 0 To drReader.FieldCount - 1
                lstNames.Add(drReader.GetName(intIndex).ToLower)
            Next

            ' IndexOf returns -1 when no column matches, and the ordinal-based constructor reads a
            ' field only when its ordinal is above -1. With duplicate names, the first occurrence
            ' wins.
            Me.FieldPriceBreakID = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "PriceBreakID").ToLower)
            Me.FieldName = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "Name").ToLower)
            Me.FieldCategoryID = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "CategoryID").ToLower)
            Me.FieldTypeID = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "TypeID").ToLower)
            Me.FieldLocationID = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "LocationID").ToLower)
            Me.FieldGrade = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "Grade").ToLower)
            Me.FieldPackage = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "Package").ToLower)
            Me.FieldShelfSize = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ShelfSize").ToLower)
            Me.FieldStartDate = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "StartDate").ToLower)
            Me.FieldEndDate = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "EndDate").ToLower)
            Me.FieldAvailableDays = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "AvailableDays").ToLower)
            Me.FieldActive = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "Active").ToLower)
        End Sub
    End Class

#End Region

#Region " CREATION AND LOADING "

    ''' <summary>
    ''' New records get a random key up front, so the insert and any later update or delete all
    ''' address the same row without a database-generated ID. m_blnIsDirty stays False, but Save
    ''' still inserts because m_blnIsNew is checked first.
    ''' </summary>
    Public Sub New()
        m_gPriceBreakID = Guid.NewGuid
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads by fixed positions 0 to 11, so it only works with a reader whose columns are in
    ''' CreateSelect's order. Name, AvailableDays and Active have no DBNull check, so those columns
    ''' must hold values; converting DBNull there throws. The result counts as an existing, clean
    ''' record.
    ''' </summary>
    Protected Sub New(ByVal drReader As SqlDataReader)
        m_gPriceBreakID = DirectCast(drReader(0), Guid)
        m_strName = CStr(drReader(1))
        ' Nullable integer columns become Nothing for DBNull; otherwise the value is converted
        ' with CInt, so 42 gives a Nullable holding 42.
        m_intCategoryID = If(Not drReader.IsDBNull(2), New Nullable(Of Integer)(CInt(drReader(2))), Nothing)
        m_intTypeID = If(Not drReader.IsDBNull(3), New Nullable(Of Integer)(CInt(drReader(3))), Nothing)
        m_intLocationID = If(Not drReader.IsDBNull(4), New Nullable(Of Integer)(CInt(drReader(4))), Nothing)
        ' The If is evaluated before CStr, and CStr of Nothing stays Nothing, so a DBNull Grade
        ' ends up as Nothing rather than an empty string.
        m_strGrade = CStr(If(drReader.IsDBNull(5), Nothing, drReader(5)))
        m_strPackage = CStr(If(drReader.IsDBNull(6), Nothing, drReader(6)))
        m_intShelfSize = If(Not drReader.IsDBNull(7), New Nullable(Of Integer)(CInt(drReader(7))), Nothing)
        m_dStartDate = If(Not drReader.IsDBNull(8), New Nullable(Of Date)(CDate(drReader(8))), Nothing)
        m_dEndDate = If(Not drReader.IsDBNull(9), New Nullable(Of Date)(CDate(drReader(9))), Nothing)
        m_strAvailableDays = CStr(drReader(10))
        m_blnActive = CBool(drReader(11))
    End Sub

    ''' <summary>
    ''' Loads only the columns that the Ordinals object found; missing ones keep their defaults
    ''' (Guid.Empty, Nothing, False). The record counts as existing. If a property is then changed,
    ''' saving it updates every column, including the defaulted ones.
    ''' </summary>
    Public Sub New(ByVal drReader As SqlDataReader, ByVal oOrdinals As Ordinals)
        If oOrdinals.FieldPriceBreakID > -1 Then m_gPriceBreakID = DirectCast(drReader(oOrdinals.FieldPriceBreakID), Guid)
        If oOrdinals.FieldName > -1 Then m_strName = CStr(drReader(oOrdinals.FieldName))
        If oOrdinals.FieldCategoryID > -1 Then m_intCategoryID = If(Not drReader.IsDBNull(oOrdinals.FieldCategoryID), New Nullable(Of Integer)(CInt(drReader(oOrdinals.FieldCategoryID))), Nothing)
        If oOrdinals.FieldTypeID > -1 Then m_intTypeID = If(Not drReader.IsDBNull(oOrdinals.FieldTypeID), New Nullable(Of Integer)(CInt(drReader(oOrdinals.FieldTypeID))), Nothing)
        If oOrdinals.FieldLocationID > -1 Then m_intLocationID = If(Not drReader.IsDBNull(oOrdinals.FieldLocationID), New Nullable(Of Integer)(CInt(drReader(oOrdinals.FieldLocationID))), Nothing)
        If oOrdinals.FieldGrade > -1 Then m_strGrade = CStr(If(drReader.IsDBNull(oOrdinals.FieldGrade), Nothing, drReader(oOrdinals.FieldGrade)))
        If oOrdinals.FieldPackage > -1 Then m_strPackage = CStr(If(drReader.IsDBNull(oOrdinals.FieldPackage), Nothing, drReader(oOrdinals.FieldPackage)))
        If oOrdinals.FieldShelfSize > -1 Then m_intShelfSize = If(Not drReader.IsDBNull(oOrdinals.FieldShelfSize), New Nullable(Of Integer)(CInt(drReader(oOrdinals.FieldShelfSize))), Nothing)
        If oOrdinals.FieldStartDate > -1 Then m_dStartDate = If(Not drReader.IsDBNull(oOrdinals.FieldStartDate), New Nullable(Of Date)(CDate(drReader(oOrdinals.FieldStartDate))), Nothing)
        If oOrdinals.FieldEndDate > -1 Then m_dEndDate = If(Not drReader.IsDBNull(oOrdinals.FieldEndDate), New Nullable(Of Date)(CDate(drReader(oOrdinals.FieldEndDate))), Nothing)
        If oOrdinals.FieldAvailableDays > -1 Then m_strAvailableDays = CStr(drReader(oOrdinals.FieldAvailableDays))
        If oOrdinals.FieldActive > -1 Then m_blnActive = CBool(drReader(oOrdinals.FieldActive))
    End Sub

    ''' <summary>
    ''' Single point for change notifications; the name string must match the property for bindings
    ''' to react.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

    ''' <summary>
    ''' Fills parameters by index, so it depends on CreateInsert adding them in exactly this order.
    ''' Nothing strings and empty nullables are sent as DBNull.Value, so the column gets SQL NULL.
    ''' </summary>
    Protected Sub SetParamsInsert(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gPriceBreakID
        scCommand.Parameters(1).Value = m_strName
        ' DirectCast to Object boxes the Nullable as its underlying Integer. Both arms of the If
        ' need the type Object.
        scCommand.Parameters(2).Value = If(m_intCategoryID.HasValue, DirectCast(m_intCategoryID, Object), DBNull.Value)
        scCommand.Parameters(3).Value = If(m_intTypeID.HasValue, DirectCast(m_intTypeID, Object), DBNull.Value)
        scCommand.Parameters(4).Value = If(m_intLocationID.HasValue, DirectCast(m_intLocationID, Object), DBNull.Value)
        scCommand.Parameters(5).Value = If(m_strGrade Is Nothing, DirectCast(DBNull.Value, Object), DirectCast(m_strGrade, Object))
        scCommand.Parameters(6).Value = If(m_strPackage Is Nothing, DirectCast(DBNull.Value, Object), DirectCast(m_strPackage, Object))
        scCommand.Parameters(7).Value = If(m_intShelfSize.HasValue, DirectCast(m_intShelfSize, Object), DBNull.Value)
        scCommand.Parameters(8).Value = If(m_dStartDate.HasValue, DirectCast(m_dStartDate, Object), DBNull.Value)
        scCommand.Parameters(9).Value = If(m_dEndDate.HasValue, DirectCast(m_dEndDate, Object), DBNull.Value)
        scCommand.Parameters(10).Value = m_strAvailableDays
        scCommand.Parameters(11).Value = m_blnActive
    End Sub

    ''' <summary>
    ''' Same values as the insert, in CreateUpdate's parameter order. Index 0 feeds the WHERE clause
    ''' and the rest feed the SET list.
    ''' </summary>
    Protected Sub SetParamsUpdate(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gPriceBreakID
        scCommand.Parameters(1).Value = m_strName
        scCommand.Parameters(2).Value = If(m_intCategoryID.HasValue, DirectCast(m_intCategoryID, Object), DBNull.Value)
        scCommand.Parameters(3).Value = If(m_intTypeID.HasValue, DirectCast(m_intTypeID, Object), DBNull.Value)
        scCommand.Parameters(4).Value = If(m_intLocationID.HasValue, DirectCast(m_intLocationID, Object), DBNull.Value)
        scCommand.Parameters(5).Value = If(m_strGrade Is Nothing, DirectCast(DBNull.Value, Object), DirectCast(m_strGrade, Object))
        scCommand.Parameters(6).Value = If(m_strPackage Is Nothing, DirectCast(DBNull.Value, Object), DirectCast(m_strPackage, Object))
        scCommand.Parameters(7).Value = If(m_intShelfSize.HasValue, DirectCast(m_intShelfSize, Object), DBNull.Value)
        scCommand.Parameters(8).Value = If(m_dStartDate.HasValue, DirectCast(m_dStartDate, Object), DBNull.Value)
        scCommand.Parameters(9).Value = If(m_dEndDate.HasValue, DirectCast(m_dEndDate, Object), DBNull.Value)
        scCommand.Parameters(10).Value = m_strAvailableDays
        scCommand.Parameters(11).Value = m_blnActive
    End Sub

    ''' <summary>
    ''' Only the key is needed, matching CreateDelete's single parameter.
    ''' </summary>
    Protected Sub SetParamsDelete(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gPriceBreakID
    End Sub

    ''' <summary>
    ''' Writes one DataTable row for the bulk-merge upload. The indexes follow
    ''' CreateBulkMergeTable's column order, and index 12 carries the dirty flag into __MODIFIED__.
    ''' </summary>
    Protected Sub SetRowMerge(ByVal drRow As DataRow)
        drRow(0) = m_gPriceBreakID
        drRow(1) = m_strName
        drRow(2) = If(m_intCategoryID.HasValue, DirectCast(m_intCategoryID, Object), DBNull.Value)
        drRow(3) = If(m_intTypeID.HasValue, DirectCast(m_intTypeID, Object), DBNull.Value)
        drRow(4) = If(m_intLocationID.HasValue, DirectCast(m_intLocationID, Object), DBNull.Value)
        drRow(5) = If(m_strGrade Is Nothing, DirectCast(DBNull.Value, Object), DirectCast(m_strGrade, Object))
        drRow(6) = If(m_strPackage Is Nothing, DirectCast(DBNull.Value, Object), DirectCast(m_strPackage, Object))
        drRow(7) = If(m_intShelfSize.HasValue, DirectCast(m_intShelfSize, Object), DBNull.Value)
        drRow(8) = If(m_dStartDate.HasValue, DirectCast(m_dStartDate, Object), DBNull.Value)
        drRow(9) = If(m_dEndDate.HasValue, DirectCast(m_dEndDate, Object), DBNull.Value)
        drRow(10) = m_strAvailableDays
        drRow(11) = m_blnActive
        ' A clean record uploads 0 here, so during Sync its matched row is left untouched and
        ' produces no output row. A dirty record uploads 1 and its row is updated.
        drRow(12) = m_blnIsDirty
    End Sub

    ''' <summary>
    ''' Fills the single key column of the bulk-delete table.
    ''' </summary>
    Protected Sub SetRowDelete(ByVal drRow As DataRow)
        drRow(0) = m_gPriceBreakID
    End Sub

    ''' <summary>
    ''' Counts all rows in PosPriceBreak. COUNT(*) returns an int, so CInt only unboxes it.
    ''' </summary>
    Public Shared Function GetCount(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CInt(LoadFromScalar(scCommand))
        End Using
    End Function

    ''' <summary>
    ''' Returns every row, unsorted and unfiltered, as clean existing records. An empty table gives
    ''' an empty list, not Nothing.
    ''' </summary>
    Public Shared Function LoadAll(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosPriceBreak)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' The key is bound as a parameter, not pasted into the SQL text. Returns Nothing when no row
    ''' has this key.
    ''' </summary>
    Public Shared Function LoadByID(ByVal gPriceBreakID As Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As DbPcsPosPriceBreak
        Using scCommand As SqlCommand = CreateSelect( _
         New String() { _
          "[PriceBreakID] = @PriceBreakID"}, _
         New SqlParameter() { _
          CreateParam("@PriceBreakID", SqlDbType.UniqueIdentifier, gPriceBreakID)}, _
         Nothing, _
         scConnection, _
         stTransaction)
            Return LoadFromCommand(scCommand)
        End Using
    End Function

#End Region

#Region " SAVING AND DELETING "

    ''' <summary>
    ''' Chooses by state: a new record is inserted, an existing dirty one is updated, and an
    ''' existing clean one skips the database entirely. Flags are cleared only after ExecuteNonQuery
    ''' returns, so a failed command leaves the record new or dirty for a retry. The affected row
    ''' count is not checked, so an UPDATE that matched no row still clears the dirty flag.
    ''' </summary>
    Public Sub Save(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        If m_blnIsNew Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                scCommand.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCommand)
                scCommand.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Sub

    ''' <summary>
    ''' A record never inserted has no row, so nothing is sent. The flags are not changed
    ''' afterwards, so the object still counts as existing, and a later Save after an edit would
    ''' issue an UPDATE against the deleted key.
    ''' </summary>
    Public Sub Delete(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        If Not m_blnIsNew Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                scCommand.ExecuteNonQuery()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Uploads only records that are new or dirty, then merges with insert and update enabled and
    ''' delete disabled, so table rows absent from the list are kept. Example: a list of 10 with 2
    ''' new and 3 edited records uploads 5 rows. It returns Inserted 2 and Updated 3 when the new
    ''' keys are not yet in the table.
    ''' </summary>
    Public Shared Function Save(ByVal lstRecords As List(Of DbPcsPosPriceBreak), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        Dim llRecords As New LinkedList(Of DbPcsPosPriceBreak)

        For Each oRecord As DbPcsPosPriceBreak In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then llRecords.AddLast(oRecord)
        Next

        Return BulkMerge(llRecords.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Treats the whole list as the desired contents of the table. Every record is uploaded,
    ''' missing keys are inserted, and matched rows whose record is dirty are updated. Any table row
    ''' whose key is not in the list is deleted, so an empty list deletes every row.
    ''' </summary>
    Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsPosPriceBreak), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        Return BulkMerge(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Deletes the rows whose keys appear in the list and returns the row count from the joined
    ''' DELETE. The records' flags are not changed.
    ''' </summary>
    Public Shared Function Delete(ByVal lstRecords As List(Of DbPcsPosPriceBreak), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Return BulkDelete(lstRecords.ToArray, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Order matters: #Source must exist before the upload, and the upload must finish before the
    ''' MERGE reads it. All steps must use the same connection, because a # table is visible only to
    ''' the session that created it. Flags on the uploaded records are reset only after the whole
    ''' merge succeeds.
    ''' </summary>
    Protected Shared Function BulkMerge( _
     ByVal atRecords() As DbPcsPosPriceBreak, _
     ByVal blnInsert As Boolean, _
     ByVal blnUpdate As Boolean, _
     ByVal blnDelete As Boolean, _
     ByVal scConnection As SqlConnection, _
     ByVal stTransaction As SqlTransaction) _
     As Changes
        Dim oResult As Changes
        Dim oException As Exception = Nothing

        ' Runs outside the Try, so if creation fails (for example, when #Source already exists on
        ' this connection) the exception propagates and no drop is attempted.
        CreateMergeSourceTempTable(scConnection, stTransaction)
        Try
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

            ' No partition fields are passed, so the MERGE matches on the key alone, and with
            ' delete enabled it may remove any row in the table.
            Using scBulkMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                oResult = ProcessMerge(atRecords, scBulkMerge, scConnection, stTransaction)
            End Using
        Catch oEx As Exception
            oException = oEx
        Finally
            ' Without a transaction the temp table is always dropped. Inside a transaction it is
            ' dropped only on success; after an error it stays on the connection, and a rollback
            ' of the transaction that created it also removes it.
            If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        ' The error is rethrown only after the Finally block has run, so cleanup happens before
        ' the caller sees it.
        If oException IsNot Nothing Then Throw oException

        ' Every record in the array is marked clean and existing, including Sync records that were
        ' already clean and records whose row was left unchanged.
        For Each oRecord As DbPcsPosPriceBreak In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next

        Return oResult
    End Function

    ''' <summary>
    ''' Follows the same temp-table pattern as BulkMerge, but #Source holds only keys and the DELETE
    ''' joins on them. Keys that match no row add nothing to the count.
    ''' </summary>
    Protected Shared Function BulkDelete( _
     ByVal atRecords() As DbPcsPosPriceBreak, _
     ByVal scConnection As SqlConnection, _
     ByVal stTransaction As SqlTransaction) _
     As Integer
        Dim intResult As Integer
        Dim oException As Exception = Nothing

        CreateDeleteSourceTempTable(scConnection, stTransaction)
        Try
            ' The DataTable is filled in memory first, one row per record, before any data is
            ' sent.
            Using dtSource As DataTable = CreateBulkDeleteTable()
                Dim drRow As DataRow

                For Each oRecord As DbPcsPosPriceBreak In atRecords
                    drRow = dtSource.NewRow
                    oRecord.SetRowDelete(drRow)
                    dtSource.Rows.Add(drRow)
                Next

                ' Passing stTransaction enlists the bulk copy in the caller's transaction, so it
                ' commits or rolls back with the other steps.
                Using scBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    scBulkCopy.DestinationTableName = "#Source"

                    ' Maps each DataTable column to the #Source column of the same name, so the
                    ' mapping is by name, not by position.
                    For Each datColumn As DataColumn In dtSource.Columns
                        scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(datColumn.ColumnName, datColumn.ColumnName))
                    Next

                    scBulkCopy.WriteToServer(dtSource)
                End Using
            End Using

            Using scBulkDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' ExecuteNonQuery returns the number of table rows deleted; a key listed twice
                ' still deletes its row only once.
                intResult = scBulkDelete.ExecuteNonQuery
            End Using
        Catch oEx As Exception
            oException = oEx
        Finally
            If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If oException IsNot Nothing Then Throw oException

        Return intResult
    End Function

    ''' <summary>
    ''' Reads the rows that the MERGE's OUTPUT clause returns, one per affected table row, and
    ''' tallies them by the action text in the first column.
    ''' </summary>
    Protected Shared Function ProcessMerge(ByVal atRecords As DbPcsPosPriceBreak(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        ' The DECLARE and the MERGE with OUTPUT INTO return no result set, so the reader's rows
        ' come from the final SELECT.
        Using drReader As SqlDataReader = scMerge.ExecuteReader
            Try
                Do While drReader.Read
                    ' $action yields INSERT, UPDATE or DELETE; lower-casing makes the match
                    ' independent of case, and any other text is ignored. Example: output rows
                    ' INSERT, UPDATE, UPDATE give Inserted 1, Updated 2, Deleted 0 and Total 3.
                    Select Case CStr(drReader(0)).ToLowerInvariant
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                Loop
            Finally
                drReader.Close()
            End Try
        End Using

        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Builds an in-memory DataTable with one row per record and bulk-copies it into #Source. The
    ''' DataTable has no __RecordIndex__ column, so the server fills that identity column itself,
    ''' starting at 0 and stepping by 1.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords() As DbPcsPosPriceBreak, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Using dtSource As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow

            For Each oRecord As DbPcsPosPriceBreak In atRecords
                drRow = dtSource.NewRow
                oRecord.SetRowMerge(drRow)
                dtSource.Rows.Add(drRow)
            Next

            Using scBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                scBulkCopy.DestinationTableName = "#Source"

                For Each datColumn As DataColumn In dtSource.Columns
                    scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(datColumn.ColumnName, datColumn.ColumnName))
                Next

                scBulkCopy.WriteToServer(dtSource)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The column names must equal those in CreateBulkMergeTable, because the upload maps by name.
    ''' __RecordIndex__ is generated by the server and echoed by the MERGE's OUTPUT clause.
    ''' __MODIFIED__ is NOT NULL, so each uploaded row must carry a flag.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Dim strQuery As String = _
            "CREATE TABLE [#Source] (" & _
                "[PriceBreakID] UNIQUEIDENTIFIER, " & _
                "[Name] NVARCHAR(MAX), " & _
                "[CategoryID] INT, " & _
                "[TypeID] INT, " & _
                "[LocationID] INT, " & _
                "[Grade] VARCHAR(MAX), " & _
                "[Package] VARCHAR(MAX), " & _
                "[ShelfSize] INT, " & _
                "[StartDate] DATETIME, " & _
                "[EndDate] DATETIME, " & _
                "[AvailableDays] VARCHAR(MAX), " & _
                "[Active] BIT, " & _
                "[__RecordIndex__] BIGINT IDENTITY(0, 1), " & _
                "[__MODIFIED__] BIT NOT NULL)"

        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' For bulk deletes, #Source needs only the key column that the DELETE joins on.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Dim strQuery As String = "CREATE TABLE [#Source] ([PriceBreakID] UNIQUEIDENTIFIER)"

        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Shared by the merge and delete paths because both create a table named #Source; another bulk
    ''' call on the same connection cannot create it until this has run.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Dim strQuery As String = "DROP TABLE [#Source]"

        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Column names must equal the #Source column names because the bulk copy maps by name. The
    ''' column order must match the indexes that SetRowMerge writes.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim dtResult As New DataTable("PosPriceBreak")

        With dtResult.Columns
            .Add("PriceBreakID", GetType(Guid))
            .Add("Name", GetType(String))
            .Add("CategoryID", GetType(Integer))
            .Add("TypeID", GetType(Integer))
            .Add("LocationID", GetType(Integer))
            .Add("Grade", GetType(String))
            .Add("Package", GetType(String))
            .Add("ShelfSize", GetType(Integer))
            .Add("StartDate", GetType(Date))
            .Add("EndDate", GetType(Date))
            .Add("AvailableDays", GetType(String))
            .Add("Active", GetType(Boolean))
            .Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        End With

        Return dtResult
    End Function

    ''' <summary>
    ''' A single Guid column, filled by SetRowDelete.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dtResult As New DataTable("PosPriceBreak")

        dtResult.Columns.Add("PriceBreakID", GetType(Guid))

        Return dtResult
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing when the query returns no rows.
    ''' </summary>
    Protected Shared Function LoadFromScalar(ByVal scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar
    End Function

    ''' <summary>
    ''' Only the first row is read, and any extra rows are ignored. The Finally closes the reader
    ''' even when the constructor throws on a bad value.
    ''' </summary>
    Protected Shared Function LoadFromCommand(ByVal scCommand As SqlCommand) As DbPcsPosPriceBreak
        Dim oResult As DbPcsPosPriceBreak = Nothing

        Using drReader As SqlDataReader = scCommand.ExecuteReader
            Try
                If drReader.Read Then oResult = New DbPcsPosPriceBreak(drReader)
            Finally
                drReader.Close()
            End Try
        End Using

        Return oResult
    End Function

    ''' <summary>
    ''' Each row becomes a clean existing record through the positional constructor, so the command
    ''' must select columns in CreateSelect's order.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlCommand) As List(Of DbPcsPosPriceBreak)
        Dim lstResults As New List(Of DbPcsPosPriceBreak)

        Using drReader As SqlDataReader = scCommand.ExecuteReader
            Try
                Do While drReader.Read
                    lstResults.Add(New DbPcsPosPriceBreak(drReader))
                Loop
            Finally
                drReader.Close()
            End Try
        End Using

        Return lstResults
    End Function

    ''' <summary>
    ''' The value is bound separately from the SQL text, and the caller chooses the SqlDbType, such
    ''' as UniqueIdentifier for key lookups.
    ''' </summary>
    Protected Shared Function CreateParam(ByVal strName As String, ByVal sdtType As SqlDbType, ByVal objValue As Object) As SqlParameter
        Return New SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function

    Protected Shared Function CreateCount( _
     ByVal astrWhere() As String, _
     ByVal aspParams() As SqlParameter, _
     ByVal scConnection As SqlConnection, _
     ByVal stTransaction As SqlTransaction) _
     As SqlCommand
        Dim strCommand As String = "SELECT COUNT(*)" & vbNewLine & _
         "FROM [PosPriceBreak]"
        Dim scCommand As SqlCommand

        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then strCommand &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"

        scCommand = New SqlCommand(strCommand, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then scCommand.Parameters.AddRange(aspParams)
        Return scCommand
    End Function

    Protected Shared Function CreateSelect( _
     ByVal astrWhere() As String, _
     ByVal aspParams() As SqlParameter, _
     ByVal astrSort() As String, _
     ByVal scConnection As SqlConnection, _
     ByVal stTransaction As SqlTransaction) _
     As SqlCommand
        ' A limit of -1 means no TOP clause.
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Builds a SELECT with optional TOP, WHERE and ORDER BY. A negative limit omits TOP, 0 yields
    ''' TOP (0), which returns no rows, and 5 yields SELECT TOP (5). Sort entries are raw SQL joined
    ''' with commas, such as {"[Name]", "[StartDate] DESC"}.
    ''' </summary>
    Protected Shared Function CreateSelect( _
     ByVal astrWhere() As String, _
     ByVal aspParams() As SqlParameter, _
     ByVal astrSort() As String, _
     ByVal intLimit As Integer, _
     ByVal scConnection As SqlConnection, _
     ByVal stTransaction As SqlTransaction) _
     As SqlCommand
        Dim strCommand As String
        Dim scCommand As SqlCommand

        If intLimit < 0 Then
            strCommand = "SELECT "
        Else
            strCommand = "SELECT TOP (" & intLimit & ") "
        End If

        ' The positional constructor relies on this column order, so adding or moving a column
        ' here means changing both.
        strCommand &= "[PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" & vbNewLine & _
         "FROM [PosPriceBreak]"
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then strCommand &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then strCommand &= vbNewLine & "ORDER BY " & String.Join(", ", astrSort)

        scCommand = New SqlCommand(strCommand, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then scCommand.Parameters.AddRange(aspParams)
        Return scCommand
    End Function

    ''' <summary>
    ''' Parameters are created without values. SetParamsInsert fills them by index, so the Add order
    ''' here is the contract between the two.
    ''' </summary>
    Protected Shared Function CreateInsert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strCommand As String = "INSERT INTO [PosPriceBreak] ([PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active])" & vbNewLine & _
         "VALUES (@PriceBreakID, @Name, @CategoryID, @TypeID, @LocationID, @Grade, @Package, @ShelfSize, @StartDate, @EndDate, @AvailableDays, @Active)"
        Dim scCommand As New SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

        scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@Name", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@CategoryID", SqlDbType.Int)
        scCommand.Parameters.Add("@TypeID", SqlDbType.Int)
        scCommand.Parameters.Add("@LocationID", SqlDbType.Int)
        scCommand.Parameters.Add("@Grade", SqlDbType.VarChar)
        scCommand.Parameters.Add("@Package", SqlDbType.VarChar)
        scCommand.Parameters.Add("@ShelfSize", SqlDbType.Int)
        scCommand.Parameters.Add("@StartDate", SqlDbType.DateTime)
        scCommand.Parameters.Add("@EndDate", SqlDbType.DateTime)
        scCommand.Parameters.Add("@AvailableDays", SqlDbType.VarChar)
        scCommand.Parameters.Add("@Active", SqlDbType.Bit)

        Return scCommand
    End Function

    ''' <summary>
    ''' The key is parameter 0 even though it appears last in the text, which matches
    ''' SetParamsUpdate's indexes. The UPDATE never changes the key column.
    ''' </summary>
    Protected Shared Function CreateUpdate(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strCommand As String = "UPDATE [PosPriceBreak]" & vbNewLine & _
         "SET [Name] = @Name, [CategoryID] = @CategoryID, [TypeID] = @TypeID, [LocationID] = @LocationID, [Grade] = @Grade, [Package] = @Package, [ShelfSize] = @ShelfSize, [StartDate] = @StartDate, [EndDate] = @EndDate, [AvailableDays] = @AvailableDays, [Active] = @Active" & vbNewLine & _
         "WHERE ([PriceBreakID] = @PriceBreakID)"
        Dim scCommand As New SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

        scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@Name", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@CategoryID", SqlDbType.Int)
        scCommand.Parameters.Add("@TypeID", SqlDbType.Int)
        scCommand.Parameters.Add("@LocationID", SqlDbType.Int)
        scCommand.Parameters.Add("@Grade", SqlDbType.VarChar)
        scCommand.Parameters.Add("@Package", SqlDbType.VarChar)
        scCommand.Parameters.Add("@ShelfSize", SqlDbType.Int)
        scCommand.Parameters.Add("@StartDate", SqlDbType.DateTime)
        scCommand.Parameters.Add("@EndDate", SqlDbType.DateTime)
        scCommand.Parameters.Add("@AvailableDays", SqlDbType.VarChar)
        scCommand.Parameters.Add("@Active", SqlDbType.Bit)

        Return scCommand
    End Function

    ''' <summary>
    ''' Removes the single row with the given key; when no row has that key, the command simply
    ''' affects nothing.
    ''' </summary>
    Protected Shared Function CreateDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strCommand As String = "DELETE FROM [PosPriceBreak]" & vbNewLine & _
         "WHERE [PriceBreakID] = @PriceBreakID"
        Dim scCommand As New SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

        scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier)

        Return scCommand
    End Function

    ''' <summary>
    ''' Builds one batch: it declares a table variable, runs a MERGE from #Source into PosPriceBreak
    ''' that writes $action and the source row index into that variable, then selects it back for
    ''' ProcessMerge to count. The three flags choose which WHEN arms appear.
    ''' </summary>
    Protected Shared Function CreateBulkMerge( _
     ByVal blnInsert As Boolean, _
     ByVal blnUpdate As Boolean, _
     ByVal blnDelete As Boolean, _
     ByVal astrPartitionFields() As String, _
     ByVal scConnection As SqlConnection, _
     ByVal stTransaction As SqlTransaction) _
     As SqlCommand
        Dim strCommand As String

        strCommand = _
         "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbNewLine & _
         "MERGE INTO [PosPriceBreak] AS d" & vbNewLine & _
         "USING [#Source] AS s" & vbNewLine & _
         "ON (((d.[PriceBreakID] IS NOT NULL AND s.[PriceBreakID] IS NOT NULL AND d.[PriceBreakID] = s.[PriceBreakID]) OR (d.[PriceBreakID] IS NULL AND s.[PriceBreakID] IS NULL)))" & vbNewLine

        ' Each partition field adds an equality between table and source; for example, LocationID
        ' adds AND (d.[LocationID] = s.[LocationID]). Field names are bracket-escaped.
        If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
            strCommand &= _
             "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray) & ")" & _
             vbNewLine
        End If

        ' Source rows with no matching key are inserted regardless of their __MODIFIED__ flag.
        If blnInsert Then
            strCommand &= _
             "WHEN NOT MATCHED BY TARGET" & vbNewLine & _
             "    THEN INSERT ([PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active])" & vbNewLine & _
             "    VALUES (s.[PriceBreakID], s.[Name], s.[CategoryID], s.[TypeID], s.[LocationID], s.[Grade], s.[Package], s.[ShelfSize], s.[StartDate], s.[EndDate], s.[AvailableDays], s.[Active])" & vbNewLine
        End If

        ' Table rows with no matching source row are deleted. With partition fields, the delete is
        ' limited to rows whose field equals a parameter named after it, such as d.[LocationID] =
        ' @LocationID, so the command needs those parameters added before it runs.
        If blnDelete Then
            If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
                strCommand &= _
                 "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray) & ")" & _
                 vbNewLine
            Else
                strCommand &= "WHEN NOT MATCHED BY SOURCE" & vbNewLine
            End If

            strCommand &= _
             "    THEN DELETE" & vbNewLine
        End If

        ' A matched row is overwritten only when the uploaded record was dirty; every non-key
        ' column is then copied from #Source.
        If blnUpdate Then
            strCommand &= _
             "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine & _
             "    THEN UPDATE SET d.[Name] = s.[Name], d.[CategoryID] = s.[CategoryID], d.[TypeID] = s.[TypeID], d.[LocationID] = s.[LocationID], d.[Grade] = s.[Grade], d.[Package] = s.[Package], d.[ShelfSize] = s.[ShelfSize], d.[StartDate] = s.[StartDate], d.[EndDate] = s.[EndDate], d.[AvailableDays] = s.[AvailableDays], d.[Active] = s.[Active]" & vbNewLine
        End If

        ' A deleted row has no source row, so its index is NULL; ProcessMerge reads only the
        ' action column.
        strCommand &= _
             "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbNewLine & _
             "SELECT * FROM @Output"

        Return _
         New SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    ''' <summary>
    ''' Deletes every table row whose key appears in #Source, using the same NULL-aware key match as
    ''' the MERGE.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strCommand As String = _
         "DELETE d" & vbNewLine & _
         "FROM [PosPriceBreak] d" & vbNewLine & _
         "INNER JOIN [#Source] s ON (((d.[PriceBreakID] IS NOT NULL AND s.[PriceBreakID] IS NOT NULL AND d.[PriceBreakID] = s.[PriceBreakID]) OR (d.[PriceBreakID] IS NULL AND s.[PriceBreakID] IS NULL)))"

        Return _
         New SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    ''' <summary>
    ''' Doubles any closing bracket before wrapping, so a name like a]b becomes [a]]b] and cannot
    ''' end the quoted identifier early.
    ''' </summary>
    Protected Shared Function EscapeSqlName(ByVal strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

#End Region

#Region " CUSTOM CODE "


    ''' <summary>
    ''' Same as LoadAll, but filtered to rows whose Active bit is 1.
    ''' </summary>
    Public Shared Function LoadAllActive(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosPriceBreak)
        Using scCommand As SqlCommand = CreateSelect({"[Active] = 1"}, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

#End Region

#Region " CHANGE REPORTING "

    ''' <summary>
    ''' Tally of MERGE output rows by action. Total is computed once in the constructor and does not
    ''' follow later changes to the fields.
    ''' </summary>
    Public Structure Changes
        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer

        Public Sub New(ByVal intInserted As Integer, ByVal intUpdated As Integer, ByVal intDeleted As Integer)
            ' Example: 2 inserted, 3 updated and 1 deleted give Total 6.
            Me.Total = intInserted + intUpdated + intDeleted
            Me.Inserted = intInserted
            Me.Updated = intUpdated
            Me.Deleted = intDeleted
        End Sub
    End Structure

#End Region

#Region " ASYNC LOADING "

    ''' <summary>
    ''' Awaits the same scalar call as LoadFromScalar without blocking the calling thread.
    ''' </summary>
    Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync
    End Function

    ''' <summary>
    ''' Async counterpart of LoadFromCommand: first row only, and Nothing when the result is empty.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlCommand) As Task(Of DbPcsPosPriceBreak)
        Dim oResult As DbPcsPosPriceBreak = Nothing

        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync
            Try
                If Await drReader.ReadAsync Then oResult = New DbPcsPosPriceBreak(drReader)
            Finally
                drReader.Close()
            End Try
        End Using

        Return oResult
    End Function

    ''' <summary>
    ''' Async counterpart of LoadFromCommandList; each row still goes through the positional
    ''' constructor, so column order matters here too.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlCommand) As Task(Of List(Of DbPcsPosPriceBreak))
        Dim lstResults As New List(Of DbPcsPosPriceBreak)

        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync
            Try
                Do While Await drReader.ReadAsync
                    lstResults.Add(New DbPcsPosPriceBreak(drReader))
                Loop
            Finally
                drReader.Close()
            End Try
        End Using

        Return lstResults
    End Function

    ''' <summary>
    ''' The task result is the same count that GetCount returns.
    ''' </summary>
    Public Shared Async Function GetCountAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CInt(Await LoadFromScalarAsync(scCommand))
        End Using
    End Function

    ''' <summary>
    ''' Async form of LoadAll, returning an empty list when the table has no rows.
    ''' </summary>
    Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosPriceBreak))
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Async form of LoadByID; the task result is Nothing when no row has this key.
    ''' </summary>
    Public Shared Async Function LoadByIDAsync(ByVal gPriceBreakID As Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsPosPriceBreak)
        Using scCommand As SqlCommand = CreateSelect( _
         New String() { _
          "[PriceBreakID] = @PriceBreakID"}, _
         New SqlParameter() { _
          CreateParam("@PriceBreakID", SqlDbType.UniqueIdentifier, gPriceBreakID)}, _
         Nothing, _
         scConnection, _
         stTransaction)
            Return Await LoadFromCommandAsync(scCommand)
        End Using
    End Function

#End Region

#Region " ASYNC SAVING AND DELETING "

    ''' <summary>
    ''' Same state logic as Save. The flags are reset only after the awaited command completes, so a
    ''' faulted task leaves the record new or dirty.
    ''' </summary>
    Public Async Function SaveAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        If m_blnIsNew Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                Await scCommand.ExecuteNonQueryAsync
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCommand)
                Await scCommand.ExecuteNonQueryAsync
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Function

    ''' <summary>
    ''' Sends a delete only for records that were loaded or saved before, and leaves the flags as
    ''' they are.
    ''' </summary>
    Public Async Function DeleteAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        If Not m_blnIsNew Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                Await scCommand.ExecuteNonQueryAsync
            End Using
        End If
    End Function

    ''' <summary>
    ''' Filters to new or dirty records exactly as Save does before the async merge.
    ''' </summary>
    Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of DbPcsPosPriceBreak), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Dim llRecords As New LinkedList(Of DbPcsPosPriceBreak)

        For Each oRecord As DbPcsPosPriceBreak In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then llRecords.AddLast(oRecord)
        Next

        Return Await BulkMergeAsync(llRecords.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Async form of Sync: table rows missing from the list are deleted, so passing only part of
    ''' the data removes the rest.
    ''' </summary>
    Public Shared Async Function SyncAsync(ByVal lstRecords As List(Of DbPcsPosPriceBreak), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Return Await BulkMergeAsync(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    Public Shared Async Function DeleteAsync(ByVal lstRecords As List(Of DbPcsPosPriceBreak), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Return Await BulkDeleteAsync(lstRecords.ToArray, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Same ordering and cleanup rules as BulkMerge. The drop in the Finally block runs
    ''' synchronously on the same connection.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync( _
     ByVal atRecords() As DbPcsPosPriceBreak, _
     ByVal blnInsert As Boolean, _
     ByVal blnUpdate As Boolean, _
     ByVal blnDelete As Boolean, _
     ByVal scConnection As SqlConnection, _
     ByVal stTransaction As SqlTransaction) _
     As Task(Of Changes)
        Dim oResult As Changes
        Dim oException As Exception = Nothing

        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)
        Try
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            Using scBulkMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                oResult = Await ProcessMergeAsync(atRecords, scBulkMerge, scConnection, stTransaction)
            End Using
        Catch oEx As Exception
            oException = oEx
        Finally
            If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If oException IsNot Nothing Then Throw oException

        For Each oRecord As DbPcsPosPriceBreak In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next

        Return oResult
    End Function

    ''' <summary>
    ''' Async counterpart of BulkDelete, with the same create, upload, delete and drop sequence.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync( _
     ByVal atRecords() As DbPcsPosPriceBreak, _
     ByVal scConnection As SqlConnection, _
     ByVal stTransaction As SqlTransaction) _
     As Task(Of Integer)
        Dim intResult As Integer
        Dim oException As Exception = Nothing

        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)
        Try
            Using dtSource As DataTable = CreateBulkDeleteTable()
                Dim drRow As DataRow

                For Each oRecord As DbPcsPosPriceBreak In atRecords
                    drRow = dtSource.NewRow
                    oRecord.SetRowDelete(drRow)
                    dtSource.Rows.Add(drRow)
                Next

                Using scBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    scBulkCopy.DestinationTableName = "#Source"

                    For Each datColumn As DataColumn In dtSource.Columns
                        scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(datColumn.ColumnName, datColumn.ColumnName))
                    Next

                    Await scBulkCopy.WriteToServerAsync(dtSource)
                End Using
            End Using

            Using scBulkDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                intResult = Await scBulkDelete.ExecuteNonQueryAsync
            End Using
        Catch oEx As Exception
            oException = oEx
        Finally
            If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If oException IsNot Nothing Then Throw oException

        Return intResult
    End Function

    ''' <summary>
    ''' Counts OUTPUT rows by action like ProcessMerge, but reads them asynchronously.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(ByVal atRecords As DbPcsPosPriceBreak(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        Using drReader As SqlDataReader = Await scMerge.ExecuteReaderAsync
            Try
                Do While Await drReader.ReadAsync
                    Select Case CStr(drReader(0)).ToLowerInvariant
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                Loop
            Finally
                drReader.Close()
            End Try
        End Using

        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Async upload of the merge rows; the DataTable layout and name mapping are the same as in
    ''' UploadMergeRecordsToTemp.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords() As DbPcsPosPriceBreak, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Using dtSource As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow

            For Each oRecord As DbPcsPosPriceBreak In atRecords
                drRow = dtSource.NewRow
                oRecord.SetRowMerge(drRow)
                dtSource.Rows.Add(drRow)
            Next

            Using scBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                scBulkCopy.DestinationTableName = "#Source"

                For Each datColumn As DataColumn In dtSource.Columns
                    scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(datColumn.ColumnName, datColumn.ColumnName))
                Next

                Await scBulkCopy.WriteToServerAsync(dtSource)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Must create the same column set as CreateMergeSourceTempTable, since both feed the MERGE
    ''' built by CreateBulkMerge.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Dim strQuery As String = _
            "CREATE TABLE [#Source] (" & _
                "[PriceBreakID] UNIQUEIDENTIFIER, " & _
                "[Name] NVARCHAR(MAX), " & _
                "[CategoryID] INT, " & _
                "[TypeID] INT, " & _
                "[LocationID] INT, " & _
                "[Grade] VARCHAR(MAX), " & _
                "[Package] VARCHAR(MAX), " & _
                "[ShelfSize] INT, " & _
                "[StartDate] DATETIME, " & _
                "[EndDate] DATETIME, " & _
                "[AvailableDays] VARCHAR(MAX), " & _
                "[Active] BIT, " & _
                "[__RecordIndex__] BIGINT IDENTITY(0, 1), " & _
                "[__MODIFIED__] BIT NOT NULL)"

        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync
        End Using
    End Function

    ''' <summary>
    ''' Key-only #Source for the async delete path.
    ''' </summary>
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Dim strQuery As String = "CREATE TABLE [#Source] ([PriceBreakID] UNIQUEIDENTIFIER)"

        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync
        End Using
    End Function

    ''' <summary>
    ''' Asynchronous form of the DROP TABLE for #Source, with the same connection-scope rule as
    ''' DropSourceTempTable.
    ''' </summary>
    Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Dim strQuery As String = "DROP TABLE [#Source]"

        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync
        End Using
    End Function

#End Region

End Class
