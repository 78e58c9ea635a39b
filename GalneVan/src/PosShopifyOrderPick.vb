' Maps one row of the PosShopifyOrderPick table to an object that reports changes, and moves such
' rows between that table and memory through ADO.NET. Reads go through a reader-based constructor.
' Single-record writes use parameterised INSERT, UPDATE or DELETE commands, and two private flags,
' m_blnIsNew and m_blnIsDirty, decide which one runs. The constructors and property setters keep
' those flags. Lists are written in bulk: SqlBulkCopy copies rows into a session temp table
' #Source, then one MERGE or joined DELETE applies them, and Finally blocks drop the temp tables.
' Columns are bound by position, so the SELECT lists, the reader constructor, the parameter
' fillers and the bulk DataTable must all keep the eighteen columns in one order.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports Valtatia

''' <summary>
''' Implements INotifyPropertyChanged so bound views refresh. Every setter except OrderPickID's also
''' marks the object dirty, and that flag is what Save and the list Save consult.
''' </summary>
Public Class PosShopifyOrderPick
        Implements INotifyPropertyChanged

    ''' <summary>
    ''' This value is used as SqlCommand.CommandTimeout, which counts seconds, so 30 gives each
    ''' command 30 seconds. It is a shared mutable field, so changing it affects every
    ''' command built afterwards in the process.
    ''' </summary>
    Public Shared SQLTIMEOUT As Integer = 30
#Region " Properties "
#Region " FieldData Properties "
  ''' <summary>
  ''' Raised only by setters whose value really changed. The reader constructor and Save write the
  ''' fields directly, so they never raise it.
  ''' </summary>
  Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

  ''' <summary>
  ''' Primary key. The UPDATE, the DELETE, the MERGE and the bulk DELETE all locate the table row by
  ''' this value alone.
  ''' </summary>
  Private m_gOrderPickID As Guid
  Public Property OrderPickID As Guid
    Get
      Return m_gOrderPickID
    End Get
    Set(value As Guid)
      ' This setter raises the event but does not set m_blnIsDirty. Changing only the ID of a
      ' loaded record therefore makes Save send nothing. If other fields are also dirty, the
      ' UPDATE uses the new ID in its WHERE clause.
      If Not (Object.Equals(m_gOrderPickID, value)) Then
        m_gOrderPickID = value
        RaisePropertyChanged("OrderPickID")
      End If
    End Set
  End Property
  ''' <summary>
  ''' Holds DateTime.MinValue on a new record. The DateTime parameter and the DATETIME column of
  ''' #Source only accept dates from 1753 onwards, so a new record needs this and
  ''' OrderPickDownloaded set before it is saved.
  ''' </summary>
  Private m_dOrderPickCreated As DateTime
  Public Property OrderPickCreated As DateTime
    Get
      Return m_dOrderPickCreated
    End Get
    Set(value As DateTime)
      ' Object.Equals boxes both values and compares them by value. Assigning the same date again
      ' neither marks the record dirty nor raises PropertyChanged.
      If Not (Object.Equals(m_dOrderPickCreated, value)) Then
        m_dOrderPickCreated = value
        m_blnIsDirty = True
        RaisePropertyChanged("OrderPickCreated")
      End If
    End Set
  End Property
  Private m_dOrderPickDownloaded As DateTime
  Public Property OrderPickDownloaded As DateTime
    Get
      Return m_dOrderPickDownloaded
    End Get
    Set(value As DateTime)
      If Not (Object.Equals(m_dOrderPickDownloaded, value)) Then
        m_dOrderPickDownloaded = value
        m_blnIsDirty = True
        RaisePropertyChanged("OrderPickDownloaded")
      End If
    End Set
  End Property
  Private m_lngOrderPickShopifyID As Long
  Public Property OrderPickShopifyID As Long
    Get
      Return m_lngOrderPickShopifyID
    End Get
    Set(value As Long)
      If Not (Object.Equals(m_lngOrderPickShopifyID, value)) Then
        m_lngOrderPickShopifyID = value
        m_blnIsDirty = True
        RaisePropertyChanged("OrderPickShopifyID")
      End If
    End Set
  End Property
  Private m_strOrderPickShopifyOrderNo As String
  Public Property OrderPickShopifyOrderNo As String
    Get
      Return m_strOrderPickShopifyOrderNo
    End Get
    Set(value As String)
      ' For strings Object.Equals is an ordinal, case-sensitive comparison. Changing only the
      ' letter case therefore counts as a change and marks the record dirty.
      If Not (Object.Equals(m_strOrderPickShopifyOrderNo, value)) Then
        m_strOrderPickShopifyOrderNo = value
        m_blnIsDirty = True
        RaisePropertyChanged("OrderPickShopifyOrderNo")
      End If
    End Set
  End Property
  Private m_strOrderPickShopifyFirstName As String
  Public Property OrderPickShopifyFirstName As String
    Get
      Return m_strOrderPickShopifyFirstName
    End Get
    Set(value As String)
      If Not (Object.Equals(m_strOrderPickShopifyFirstName, value)) Then
        m_strOrderPickShopifyFirstName = value
        m_blnIsDirty = True
        RaisePropertyChanged("OrderPickShopifyFirstName")
      End If
    End Set
  End Property
  Private m_strOrderPickShopifyLastName As String
  Public Property OrderPickShopifyLastName As String
    Get
      Return m_strOrderPickShopifyLastName
    End Get
    Set(value As String)
      If Not (Object.Equals(m_strOrderPickShopifyLastName, value)) Then
        m_strOrderPickShopifyLastName = value
        m_blnIsDirty = True
        RaisePropertyChanged("OrderPickShopifyLastName")
      End If
    End Set
  End Property
  Private m_strOrderPickShopifyCompany As String
  Public Property OrderPickShopifyCompany As String
    Get
      Return m_strOrderPickShopifyCompany
    End Get
    Set(value As String)
      If Not (Object.Equals(m_strOrderPickShopifyCompany, value)) Then
        m_strOrderPickShopifyCompany = value
        m_blnIsDirty = True
        RaisePropertyChanged("OrderPickShopifyCompany")
      End If
    End Set
  End Property
  Private m_strOrderPickShopifyPhone As String
  Public Property OrderPickShopifyPhone As String
    Get
      Return m_strOrderPickShopifyPhone
    End Get
    Set(value As String)
      If Not (Object.Equals(m_strOrderPickShopifyPhone, value)) Then
        m_strOrderPickShopifyPhone = value
        m_blnIsDirty = True
        RaisePropertyChanged("OrderPickShopifyPhone")
      End If
    End Set
  End Property
  Private m_strOrderPickShopifyEmail As String
  Public Property OrderPickShopifyEmail As String
    Get
      Return m_strOrderPickShopifyEmail
    End Get
    Set(value As String)
      If Not (Object.Equals(m_strOrderPickShopifyEmail, value)) Then
        m_strOrderPickShopifyEmail = value
        m_blnIsDirty = True
        RaisePropertyChanged("OrderPickShopifyEmail")
      End If
    End Set
  End Property
  Private m_strOrderPickNotes As String
  Public Property OrderPickNotes As String
    Get
      Return m_strOrderPickNotes
    End Get
    Set(value As String)
      If Not (Object.Equals(m_strOrderPickNotes, value)) Then
        m_strOrderPickNotes = value
        m_blnIsDirty = True
        RaisePropertyChanged("OrderPickNotes")
      End If
    End Set
  End Property
  ''' <summary>
  ''' Held as a .NET Decimal. The bulk path stages it in a DECIMAL(29,9) column of #Source, which
  ''' keeps nine digits after the point.
  ''' </summary>
  Private m_decOrderPickTotalIncTax As Decimal
  Public Property OrderPickTotalIncTax As Decimal
    Get
      Return m_decOrderPickTotalIncTax
    End Get
    Set(value As Decimal)
      If Not (Object.Equals(m_decOrderPickTotalIncTax, value)) Then
        m_decOrderPickTotalIncTax = value
        m_blnIsDirty = True
        RaisePropertyChanged("OrderPickTotalIncTax")
      End If
    End Set
  End Property
  Private m_decOrderPickTotalTax As Decimal
  Public Property OrderPickTotalTax As Decimal
    Get
      Return m_decOrderPickTotalTax
    End Get
    Set(value As Decimal)
      If Not (Object.Equals(m_decOrderPickTotalTax, value)) Then
        m_decOrderPickTotalTax = value
        m_blnIsDirty = True
        RaisePropertyChanged("OrderPickTotalTax")
      End If
    End Set
  End Property
  Private m_decOrderPickShippingTotalIncTax As Decimal
  Public Property OrderPickShippingTotalIncTax As Decimal
    Get
      Return m_decOrderPickShippingTotalIncTax
    End Get
    Set(value As Decimal)
      If Not (Object.Equals(m_decOrderPickShippingTotalIncTax, value)) Then
        m_decOrderPickShippingTotalIncTax = value
        m_blnIsDirty = True
        RaisePropertyChanged("OrderPickShippingTotalIncTax")
      End If
    End Set
  End Property
  Private m_decOrderPickShippingTotalTax As Decimal
  Public Property OrderPickShippingTotalTax As Decimal
    Get
      Return m_decOrderPickShippingTotalTax
    End Get
    Set(value As Decimal)
      If Not (Object.Equals(m_decOrderPickShippingTotalTax, value)) Then
        m_decOrderPickShippingTotalTax = value
        m_blnIsDirty = True
        RaisePropertyChanged("OrderPickShippingTotalTax")
      End If
    End Set
  End Property
  ''' <summary>
  ''' Nullable because the column may be NULL. Every write path turns Nothing into DBNull.Value, and
  ''' the reader constructor turns DBNull back into Nothing.
  ''' </summary>
  Private m_lngSaleID As Long?
  Public Property SaleID As Long?
    Get
      Return m_lngSaleID
    End Get
    Set(value As Long?)
      ' Object.Equals treats two Nothing values as equal and Nothing against a number as
      ' different. Clearing a SaleID that was set therefore counts as a change and marks the
      ' record dirty.
      If Not (Object.Equals(m_lngSaleID, value)) Then
        m_lngSaleID = value
        m_blnIsDirty = True
        RaisePropertyChanged("SaleID")
      End If
    End Set
  End Property
  Private m_blnOrderPickComplete As Boolean
  Public Property OrderPickComplete As Boolean
    Get
      Return m_blnOrderPickComplete
    End Get
    Set(value As Boolean)
      If Not (Object.Equals(m_blnOrderPickComplete, value)) Then
        m_blnOrderPickComplete = value
        m_blnIsDirty = True
        RaisePropertyChanged("OrderPickComplete")
      End If
    End Set
  End Property
  Private m_blnOrderPickUploaded As Boolean
  Public Property OrderPickUploaded As Boolean
    Get
      Return m_blnOrderPickUploaded
    End Get
    Set(value As Boolean)
      If Not (Object.Equals(m_blnOrderPickUploaded, value)) Then
        m_blnOrderPickUploaded = value
        m_blnIsDirty = True
        RaisePropertyChanged("OrderPickUploaded")
      End If
    End Set
  End Property
#End Region

#End Region

#Region " Constructors "

    ''' <summary>
    ''' A new object gets a fresh GUID key and is flagged as new. Its first Save inserts it, and
    ''' Delete ignores it until then. Every other field keeps its type default: Nothing, zero, False
    ''' or DateTime.MinValue.
    ''' </summary>
    Public Sub New()
    m_gOrderPickID = Guid.NewGuid
    m_blnIsNew = True
  End Sub

  ''' <summary>
  ''' Builds a record from the reader's current row by column position, following the SELECT lists
  ''' in LoadAll, LoadByID and their async forms. Fields are assigned directly, so no event is
  ''' raised and both flags stay False. A loaded record is thus neither new nor dirty, and Save
  ''' sends nothing until a property changes.
  ''' </summary>
  Protected Sub New(ByVal drReader As SqlDataReader)
        With Me
      ' Only column 15 is tested for DBNull. The other columns are converted straight into the
      ' field types, so they must hold values, because a DBNull cannot be converted to a String,
      ' Date, Decimal or Boolean.
      .m_gOrderPickID = drReader(0)
            .m_dOrderPickCreated = drReader(1)
            .m_dOrderPickDownloaded = drReader(2)
            .m_lngOrderPickShopifyID = drReader(3)
            .m_strOrderPickShopifyOrderNo = drReader(4)
            .m_strOrderPickShopifyFirstName = drReader(5)
            .m_strOrderPickShopifyLastName = drReader(6)
            .m_strOrderPickShopifyCompany = drReader(7)
            .m_strOrderPickShopifyPhone = drReader(8)
            .m_strOrderPickShopifyEmail = drReader(9)
            .m_strOrderPickNotes = drReader(10)
            .m_decOrderPickTotalIncTax = drReader(11)
            .m_decOrderPickTotalTax = drReader(12)
            .m_decOrderPickShippingTotalIncTax = drReader(13)
            .m_decOrderPickShippingTotalTax = drReader(14)
            ' The If operator evaluates only the chosen branch, so the cast to Long? runs only
            ' when the column holds a value.
            .m_lngSaleID = If(Not drReader.IsDBNull(15), CType(drReader(15), Long?), Nothing)
            .m_blnOrderPickComplete = drReader(16)
            .m_blnOrderPickUploaded = drReader(17)
    End With
  End Sub

#End Region

#Region " Private Methods "

  ''' <summary>
  ''' Every setter calls this. The name string must match the property name exactly for bindings to
  ''' refresh the right value.
  ''' </summary>
  Private Sub RaisePropertyChanged(ByVal strPropertyName As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
  End Sub

  ''' <summary>
  ''' True from the parameterless constructor until an insert succeeds. It sends Save down the
  ''' INSERT path and makes Delete send nothing.
  ''' </summary>
  Private m_blnIsNew As Boolean
  ''' <summary>
  ''' Set by every setter except OrderPickID's whenever a value changes. Only a successful
  ''' single-record Save or SaveAsync clears it. The list Save methods read it to pick records but
  ''' leave it as it is.
  ''' </summary>
  Private m_blnIsDirty As Boolean

    Private Sub SetParamsInsert(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gOrderPickID
        scCommand.Parameters(1).Value = m_dOrderPickCreated
        scCommand.Parameters(2).Value = m_dOrderPickDownloaded
        scCommand.Parameters(3).Value = m_lngOrderPickShopifyID
        scCommand.Parameters(4).Value = m_strOrderPickShopifyOrderNo
        scCommand.Parameters(5).Value = m_strOrderPickShopifyFirstName
        scCommand.Parameters(6).Value = m_strOrderPickShopifyLastName
        scCommand.Parameters(7).Value = m_strOrderPickShopifyCompany
        scCommand.Parameters(8).Value = m_strOrderPickShopifyPhone
        scCommand.Parameters(9).Value = m_strOrderPickShopifyEmail
        scCommand.Parameters(10).Value = m_strOrderPickNotes
        scCommand.Parameters(11).Value = m_decOrderPickTotalIncTax
        scCommand.Parameters(12).Value = m_decOrderPickTotalTax
        scCommand.Parameters(13).Value = m_decOrderPickShippingTotalIncTax
        scCommand.Parameters(14).Value = m_decOrderPickShippingTotalTax
        ' Casting DBNull.Value to Object gives both branches of If a common type: either the boxed
        ' Long? value or DBNull.Value.
        scCommand.Parameters(15).Value = If(m_lngSaleID IsNot Nothing, m_lngSaleID, CType(DBNull.Value, Object))
        scCommand.Parameters(16).Value = m_blnOrderPickComplete
        scCommand.Parameters(17).Value = m_blnOrderPickUploaded
    End Sub

    Private Sub SetParamsUpdate(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_dOrderPickCreated
        scCommand.Parameters(1).Value = m_dOrderPickDownloaded
        scCommand.Parameters(2).Value = m_lngOrderPickShopifyID
        scCommand.Parameters(3).Value = m_strOrderPickShopifyOrderNo
        scCommand.Parameters(4).Value = m_strOrderPickShopifyFirstName
        scCommand.Parameters(5).Value = m_strOrderPickShopifyLastName
        scCommand.Parameters(6).Value = m_strOrderPickShopifyCompany
        scCommand.Parameters(7).Value = m_strOrderPickShopifyPhone
        scCommand.Parameters(8).Value = m_strOrderPickShopifyEmail
        scCommand.Parameters(9).Value = m_strOrderPickNotes
        scCommand.Parameters(10).Value = m_decOrderPickTotalIncTax
        scCommand.Parameters(11).Value = m_decOrderPickTotalTax
        scCommand.Parameters(12).Value = m_decOrderPickShippingTotalIncTax
        scCommand.Parameters(13).Value = m_decOrderPickShippingTotalTax
        scCommand.Parameters(14).Value = If(m_lngSaleID IsNot Nothing, m_lngSaleID, CType(DBNull.Value, Object))
        scCommand.Parameters(15).Value = m_blnOrderPickComplete
        scCommand.Parameters(16).Value = m_blnOrderPickUploaded
        scCommand.Parameters(17).Value = m_gOrderPickID
    End Sub

    Private Sub SetParamsDelete(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gOrderPickID
    End Sub

    ''' <summary>
    ''' Copies the fields into a row of the table from CreateBulkMergeTable by column index.
    ''' Positions 0 to 17 must match that table's column order; SqlBulkCopy then maps the columns to
    ''' #Source by name.
    ''' </summary>
    Private Sub SetRowMerge(ByVal drRow As DataRow)
        drRow(0) = m_gOrderPickID
        drRow(1) = m_dOrderPickCreated
        drRow(2) = m_dOrderPickDownloaded
        drRow(3) = m_lngOrderPickShopifyID
        drRow(4) = m_strOrderPickShopifyOrderNo
        drRow(5) = m_strOrderPickShopifyFirstName
        drRow(6) = m_strOrderPickShopifyLastName
        drRow(7) = m_strOrderPickShopifyCompany
        drRow(8) = m_strOrderPickShopifyPhone
        drRow(9) = m_strOrderPickShopifyEmail
        drRow(10) = m_strOrderPickNotes
        drRow(11) = m_decOrderPickTotalIncTax
        drRow(12) = m_decOrderPickTotalTax
        drRow(13) = m_decOrderPickShippingTotalIncTax
        drRow(14) = m_decOrderPickShippingTotalTax
        drRow(15) = If(m_lngSaleID IsNot Nothing, m_lngSaleID, CType(DBNull.Value, Object))
        drRow(16) = m_blnOrderPickComplete
        drRow(17) = m_blnOrderPickUploaded
    End Sub

    ''' <summary>
    ''' Fills the single OrderPickID column of the table from CreateBulkDeleteTable.
    ''' </summary>
    Private Sub SetRowDelete(ByVal drRow As DataRow)
        drRow(0) = m_gOrderPickID
    End Sub

#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Loads all records in the table
    ''' </summary>
    ''' <param name="scConnection">Connection to use to load the data</param>
    ''' <param name="stTransaction">Transaction to use to load the data or nothing</param>
    ''' <returns>All records in the database.</returns>
    Public Shared Function LoadAll(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of PosShopifyOrderPick)
        Dim strSQL As String
        Dim sRecord As PosShopifyOrderPick
        Dim lstReturn As New List(Of PosShopifyOrderPick)

        ' The reader constructor relies on this column order. Adding or reordering a column means
        ' changing both, and the same SELECT in LoadByID and the async loaders.
        strSQL = "SELECT [OrderPickID], [OrderPickCreated], [OrderPickDownloaded], [OrderPickShopifyID], [OrderPickShopifyOrderNo], [OrderPickShopifyFirstName], [OrderPickShopifyLastName], [OrderPickShopifyCompany], [OrderPickShopifyPhone], [OrderPickShopifyEmail], [OrderPickNotes], [OrderPickTotalIncTax], [OrderPickTotalTax], [OrderPickShippingTotalIncTax], [OrderPickShippingTotalTax], [SaleID], [OrderPickComplete], [OrderPickUploaded]" & vbNewLine &
               "FROM [PosShopifyOrderPick]"

        ' Commands carry stTransaction because SqlClient rejects a command on a connection with an
        ' open local transaction unless the command is given that transaction. Reads then also see
        ' changes made earlier in it.
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT

            Using drReader As SqlDataReader = scCommand.ExecuteReader
                Try
                    ' One object per row, in whatever order the server returns them, since the
                    ' query has no ORDER BY. An empty table gives an empty list, never Nothing.
                    Do While drReader.Read
                        sRecord = New PosShopifyOrderPick(drReader)
                        lstReturn.Add(sRecord)
                    Loop
                Finally
                    drReader.Close()
                End Try
            End Using
        End Using

        Return lstReturn
    End Function
    ''' <summary>
    ''' Load a PosShopifyOrderPick based on its ID
    ''' </summary>
    ''' <param name="scConnection">Connection to use to load the data</param>
    ''' <param name="stTransaction">Transaction to use to load the data or nothing</param>
    ''' <param name="gOrderPickID">ID of the PosShopifyOrderPick</param>
    ''' <returns>The PosShopifyOrderPick as identified by the ID or nothing.</returns>
    Public Shared Function LoadByID(ByVal gOrderPickID As Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As PosShopifyOrderPick
        Dim strSQL As String
        Dim sRecord As PosShopifyOrderPick = Nothing

        strSQL = "SELECT [OrderPickID], [OrderPickCreated], [OrderPickDownloaded], [OrderPickShopifyID], [OrderPickShopifyOrderNo], [OrderPickShopifyFirstName], [OrderPickShopifyLastName], [OrderPickShopifyCompany], [OrderPickShopifyPhone], [OrderPickShopifyEmail], [OrderPickNotes], [OrderPickTotalIncTax], [OrderPickTotalTax], [OrderPickShippingTotalIncTax], [OrderPickShippingTotalTax], [SaleID], [OrderPickComplete], [OrderPickUploaded]" & vbNewLine &
               "FROM [PosShopifyOrderPick]" & vbNewLine &
               "WHERE [OrderPickID] = @OrderPickID"

        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            ' A typed uniqueidentifier parameter sends the GUID as a value, not as text built into
            ' the SQL.
            scCommand.Parameters.Add("@OrderPickID", SqlDbType.UniqueIdentifier).Value = gOrderPickID

            Using drReader As SqlDataReader = scCommand.ExecuteReader
                Try
                    ' Only the first row is read. When no row matches, sRecord stays Nothing and
                    ' Nothing is returned.
                    If drReader.Read Then
                        sRecord = New PosShopifyOrderPick(drReader)
                    End If
                Finally
                    drReader.Close()
                End Try
            End Using
        End Using

        Return sRecord
    End Function

    ''' <summary>
    ''' Save the PosShopifyOrderPick
    ''' </summary>
    ''' <param name="scConnection">Connection to use to save the data</param>
    ''' <param name="stTransaction">Transaction to use to save the data or nothing</param>
    Public Sub Save(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
    ' A new object is always inserted, even if nothing was set after construction. An existing
    ' object is updated only when dirty. Otherwise no command is sent.
    If m_blnIsNew Then
      Using scInsert As SqlCommand = CreateInsert(scConnection, stTransaction)
        SetParamsInsert(scInsert)
        scInsert.ExecuteNonQuery()
        ' The flags are cleared only after ExecuteNonQuery returns. If it throws, the object keeps
        ' its flags and a later Save tries the same statement again.
        m_blnIsNew = False
        m_blnIsDirty = False
      End Using
    ElseIf m_blnIsDirty Then
      Using scUpdate As SqlCommand = CreateUpdate(scConnection, stTransaction)
        SetParamsUpdate(scUpdate)
        scUpdate.ExecuteNonQuery()
        m_blnIsNew = False
        m_blnIsDirty = False
      End Using
    End If
  End Sub
    ''' <summary>
    ''' Delete the PosShopifyOrderPick
    ''' </summary>
    ''' <param name="scConnection">Connection to use to delete the data</param>
    ''' <param name="stTransaction">Transaction to use to delete the data or nothing</param>
    Public Sub Delete(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
    ' A record that was never inserted has no table row, so no command is sent. The affected-row
    ' count is not checked, so deleting an ID that is already gone completes quietly.
    If Not m_blnIsNew Then
      Using scDelete As SqlCommand = CreateDelete(scConnection, stTransaction)
        SetParamsDelete(scDelete)
        scDelete.ExecuteNonQuery()
      End Using
    End If
  End Sub

    ''' <summary>
    ''' Save and commit a list of PosShopifyOrderPick
    ''' </summary>
    ''' <param name="lstRecords">List of PosShopifyOrderPicks</param>
    ''' <param name="scConnection">Connection to use to save the data</param>
    ''' <param name="stTransaction">Transaction to use to save the data or nothing</param>
    ''' <returns>The number of records saved</returns>
    Public Shared Function Save(ByVal lstRecords As List(Of PosShopifyOrderPick), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Dim llMerges As LinkedList(Of PosShopifyOrderPick)
        Dim sRecord As PosShopifyOrderPick

        llMerges = New LinkedList(Of PosShopifyOrderPick)
        For Each sRecord In lstRecords
            ' Only new or dirty records go into the merge, so unchanged records are not sent and
            ' do not add to the returned count. The flags on the chosen records are left as they
            ' were.
            If sRecord.m_blnIsNew OrElse sRecord.m_blnIsDirty Then
                llMerges.AddLast(sRecord)
            End If
        Next

        ' Insert and update, no delete: table rows missing from the list are kept. A new record
        ' whose ID already exists in the table is updated rather than inserted, because MERGE
        ' matches on OrderPickID alone.
        Return BulkMerge(llMerges.ToArray, True, True, False, scConnection, stTransaction)
    End Function

#Disable Warning BC42301 ' XML comment block must be immediately preceded by a valid XML element declaration. XML parsing error: whitespace is not allowed at this location
    ''' <summary>
#Enable Warning BC42301 ' XML comment block must be immediately preceded by a valid XML element declaration. XML parsing error: whitespace is not allowed at this location
    ''' Save and commit a list of PosShopifyOrderPicks
    ''' </summary>
    ''' <param name="lstRecords">List of PosShopifyOrderPicks</param>
    ''' <param name="scConnection">Connection to use to save the data</param>
    ''' <param name="stTransaction">Transaction to use to save the data or nothing</param>
    ''' <returns>The number of records saved</returns>
    Public Shared Function Sync(ByVal lstRecords As List(Of PosShopifyOrderPick), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        ' Unlike Save, every record is sent whatever its flags, and blnDelete is True, so any
        ' table row whose OrderPickID is not in the list is deleted. For example, a table with IDs
        ' A, B and C synced with records A and D updates A, inserts D and deletes B and C. An
        ' empty list therefore empties the table.
        Return BulkMerge(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function
    ''' <summary>
    ''' Deletes a list of PosShopifyOrderPicks
    ''' </summary>
    ''' <param name="lstRecords">List of PosShopifyOrderPicks</param>
    ''' <param name="scConnection">Connection to use to delete the data</param>
    ''' <param name="stTransaction">Transaction to use to delete the data or nothing</param>
    ''' <returns>The number of records deleted</returns>
    Public Shared Function Delete(ByVal lstRecords As List(Of PosShopifyOrderPick), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        ' The whole list is passed whatever its flags. Records that were never inserted simply
        ' match no row.
        Return BulkDelete(lstRecords.ToArray, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Stages the records in a session temp table and applies them with one MERGE, so any number of
    ''' records costs a fixed number of round trips. The connection must already be open. Temp
    ''' tables belong to the session, so the bulk copy and the MERGE must use this same connection
    ''' and transaction.
    ''' </summary>
    Private Shared Function BulkMerge(ByVal atRecords As PosShopifyOrderPick(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Integer
        Dim strSQL As String
        Dim drRow As DataRow

        ' #Source mirrors the eighteen table columns plus __RecordIndex__, an identity that starts
        ' at 0. The DataTable has no such column, so the server numbers the copied rows 0, 1, 2
        ' and so on as they arrive.
        strSQL = "CREATE TABLE [#Source] ([OrderPickID] UNIQUEIDENTIFIER, [OrderPickCreated] DATETIME, [OrderPickDownloaded] DATETIME, [OrderPickShopifyID] BIGINT, [OrderPickShopifyOrderNo] NVARCHAR(MAX), [OrderPickShopifyFirstName] NVARCHAR(MAX), [OrderPickShopifyLastName] NVARCHAR(MAX), [OrderPickShopifyCompany] NVARCHAR(MAX), [OrderPickShopifyPhone] NVARCHAR(MAX), [OrderPickShopifyEmail] NVARCHAR(MAX), [OrderPickNotes] NVARCHAR(MAX), [OrderPickTotalIncTax] DECIMAL(29,9), [OrderPickTotalTax] DECIMAL(29,9), [OrderPickShippingTotalIncTax] DECIMAL(29,9), [OrderPickShippingTotalTax] DECIMAL(29,9), [SaleID] BIGINT, [OrderPickComplete] BIT, [OrderPickUploaded] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1))"
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
        ' The nested Try blocks pair each CREATE with its DROP. If creating #Output fails, only
        ' #Source is dropped; otherwise both are dropped whatever happens afterwards.
        Try
            ' #Output receives, through the MERGE's OUTPUT clause, the __RecordIndex__ of each row
            ' the MERGE acted on.
            strSQL = "CREATE TABLE [#Output] ([__RecordIndex__] BIGINT)"
            Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.CommandTimeout = SQLTIMEOUT
                scCommand.ExecuteNonQuery()
            End Using
            Try
                Using dtSource As DataTable = CreateBulkMergeTable()
                    ' One DataRow per record, in array order, which is also the order that fixes
                    ' each row's __RecordIndex__ once the rows are copied.
                    For Each sRecord As PosShopifyOrderPick In atRecords
                        drRow = dtSource.NewRow
                        sRecord.SetRowMerge(drRow)
                        dtSource.Rows.Add(drRow)
                    Next
                    ' The bulk copy must also carry stTransaction, because SqlBulkCopy rejects a
                    ' connection with an open transaction unless it is given that transaction.
                    Using bcSource As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                        bcSource.DestinationTableName = "#Source"
                        ' Mapping each column to the column of the same name leaves #Source's
                        ' __RecordIndex__ unmapped, so the identity fills it. Without explicit
                        ' mappings SqlBulkCopy would map by position.
                        For Each colSource As DataColumn In dtSource.Columns
                            bcSource.ColumnMappings.Add(New SqlBulkCopyColumnMapping(colSource.ColumnName, colSource.ColumnName))
                        Next
                        bcSource.WriteToServer(dtSource)
                    End Using

                    Using scCommand As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, scConnection, stTransaction)
                        ' Returns the count the server reports to ExecuteNonQuery for the batch.
                        ' The rows produced by the trailing SELECT are not read.
                        Return scCommand.ExecuteNonQuery
                    End Using
                End Using
            Finally
                ' Dropped even when the merge throws, so a later call on the same connection can
                ' create #Output again without a name clash.
                strSQL = "DROP TABLE [#Output]"
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = SQLTIMEOUT
                    scCommand.ExecuteNonQuery()
                End Using
            End Try
        Finally
            ' Runs last, after #Output is gone, and also when creating #Output failed.
            strSQL = "DROP TABLE [#Source]"
            Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.CommandTimeout = SQLTIMEOUT
                scCommand.ExecuteNonQuery()
            End Using
        End Try
    End Function
    ''' <summary>
    ''' Same staging pattern as BulkMerge with a single-column #Source. The IDs are bulk-copied in,
    ''' then one joined DELETE removes the matching rows. No identity column or output table is
    ''' needed.
    ''' </summary>
    Private Shared Function BulkDelete(ByVal atRecords As PosShopifyOrderPick(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Integer
        Dim strSQL As String
        Dim drRow As DataRow

        strSQL = "CREATE TABLE [#Source] ([OrderPickID] UNIQUEIDENTIFIER)"
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
        Try
            Using dtSource As DataTable = CreateBulkDeleteTable()
                For Each sRecord As PosShopifyOrderPick In atRecords
                    drRow = dtSource.NewRow
                    sRecord.SetRowDelete(drRow)
                    dtSource.Rows.Add(drRow)
                Next

                Using bcSource As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    bcSource.DestinationTableName = "#Source"
                    For Each colSource As DataColumn In dtSource.Columns
                        bcSource.ColumnMappings.Add(New SqlBulkCopyColumnMapping(colSource.ColumnName, colSource.ColumnName))
                    Next
                    bcSource.WriteToServer(dtSource)
                End Using

                Using scCommand As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                    ' The DELETE's affected-row count is the return value. IDs with no table row
                    ' add nothing to it.
                    Return scCommand.ExecuteNonQuery
                End Using
            End Using
        Finally
            ' Runs whether the delete succeeded or threw, so the same connection can stage another
            ' batch later.
            strSQL = "DROP TABLE [#Source]"
            Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.CommandTimeout = SQLTIMEOUT
                scCommand.ExecuteNonQuery()
            End Using
        End Try
    End Function

    ''' <summary>
    ''' Column names must equal the #Source column names because the bulk copy maps by name. Their
    ''' order must follow SetRowMerge's indexes. SaleID is typed Long and gets DBNull.Value when the
    ''' record has no sale.
    ''' </summary>
    Private Shared Function CreateBulkMergeTable() As DataTable
        Dim dt As DataTable
        dt = New DataTable("PosShopifyOrderPick")
        With dt.Columns
            .Add("OrderPickID", GetType(Guid))
            .Add("OrderPickCreated", GetType(DateTime))
            .Add("OrderPickDownloaded", GetType(DateTime))
            .Add("OrderPickShopifyID", GetType(Long))
            .Add("OrderPickShopifyOrderNo", GetType(String))
            .Add("OrderPickShopifyFirstName", GetType(String))
            .Add("OrderPickShopifyLastName", GetType(String))
            .Add("OrderPickShopifyCompany", GetType(String))
            .Add("OrderPickShopifyPhone", GetType(String))
            .Add("OrderPickShopifyEmail", GetType(String))
            .Add("OrderPickNotes", GetType(String))
            .Add("OrderPickTotalIncTax", GetType(Decimal))
            .Add("OrderPickTotalTax", GetType(Decimal))
            .Add("OrderPickShippingTotalIncTax", GetType(Decimal))
            .Add("OrderPickShippingTotalTax", GetType(Decimal))
            .Add("SaleID", GetType(Long))
            .Add("OrderPickComplete", GetType(Boolean))
            .Add("OrderPickUploaded", GetType(Boolean))
        End With

        Return dt
    End Function
    ''' <summary>
    ''' One GUID column, named as in the bulk delete's #Source, because the mapping is by name.
    ''' </summary>
    Private Shared Function CreateBulkDeleteTable() As DataTable
        Dim dt As DataTable
        dt = New DataTable("PosShopifyOrderPick")
        With dt.Columns
            .Add("OrderPickID", GetType(Guid))
        End With

        Return dt
    End Function

    ''' <summary>
    ''' Returns a new command whose parameters are typed but unset. The caller fills them with
    ''' SetParamsInsert and disposes the command through Using. The column list, the VALUES list and
    ''' the Add calls all follow the order SetParamsInsert uses by index.
    ''' </summary>
    Private Shared Function CreateInsert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String
        Dim scCommand As SqlCommand

        strSQL = "INSERT INTO [PosShopifyOrderPick] ([OrderPickID], [OrderPickCreated], [OrderPickDownloaded], [OrderPickShopifyID], [OrderPickShopifyOrderNo], [OrderPickShopifyFirstName], [OrderPickShopifyLastName], [OrderPickShopifyCompany], [OrderPickShopifyPhone], [OrderPickShopifyEmail], [OrderPickNotes], [OrderPickTotalIncTax], [OrderPickTotalTax], [OrderPickShippingTotalIncTax], [OrderPickShippingTotalTax], [SaleID], [OrderPickComplete], [OrderPickUploaded])" & vbNewLine &
                 "VALUES (@OrderPickID, @OrderPickCreated, @OrderPickDownloaded, @OrderPickShopifyID, @OrderPickShopifyOrderNo, @OrderPickShopifyFirstName, @OrderPickShopifyLastName, @OrderPickShopifyCompany, @OrderPickShopifyPhone, @OrderPickShopifyEmail, @OrderPickNotes, @OrderPickTotalIncTax, @OrderPickTotalTax, @OrderPickShippingTotalIncTax, @OrderPickShippingTotalTax, @SaleID, @OrderPickComplete, @OrderPickUploaded)"

        scCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        With scCommand.Parameters
            .Add("@OrderPickID", SqlDbType.UniqueIdentifier)
            .Add("@OrderPickCreated", SqlDbType.DateTime)
            .Add("@OrderPickDownloaded", SqlDbType.DateTime)
            .Add("@OrderPickShopifyID", SqlDbType.BigInt)
            ' NVarChar is added without a size, so SqlClient sizes each parameter from the value
            ' it carries.
            .Add("@OrderPickShopifyOrderNo", SqlDbType.NVarChar)
            .Add("@OrderPickShopifyFirstName", SqlDbType.NVarChar)
            .Add("@OrderPickShopifyLastName", SqlDbType.NVarChar)
            .Add("@OrderPickShopifyCompany", SqlDbType.NVarChar)
            .Add("@OrderPickShopifyPhone", SqlDbType.NVarChar)
            .Add("@OrderPickShopifyEmail", SqlDbType.NVarChar)
            .Add("@OrderPickNotes", SqlDbType.NVarChar)
            .Add("@OrderPickTotalIncTax", SqlDbType.Decimal)
            .Add("@OrderPickTotalTax", SqlDbType.Decimal)
            .Add("@OrderPickShippingTotalIncTax", SqlDbType.Decimal)
            .Add("@OrderPickShippingTotalTax", SqlDbType.Decimal)
            .Add("@SaleID", SqlDbType.BigInt)
            .Add("@OrderPickComplete", SqlDbType.Bit)
            .Add("@OrderPickUploaded", SqlDbType.Bit)
        End With
        Return scCommand
    End Function

    ''' <summary>
    ''' The key is added last because SetParamsUpdate writes it at index 17. The server binds the
    ''' parameters by name, but on the client the index order must match.
    ''' </summary>
    Private Shared Function CreateUpdate(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String
        Dim scCommand As SqlCommand

        strSQL = "UPDATE [PosShopifyOrderPick]" & vbNewLine &
                 "SET [OrderPickCreated] = @OrderPickCreated, [OrderPickDownloaded] = @OrderPickDownloaded, [OrderPickShopifyID] = @OrderPickShopifyID, [OrderPickShopifyOrderNo] = @OrderPickShopifyOrderNo, [OrderPickShopifyFirstName] = @OrderPickShopifyFirstName, [OrderPickShopifyLastName] = @OrderPickShopifyLastName, [OrderPickShopifyCompany] = @OrderPickShopifyCompany, [OrderPickShopifyPhone] = @OrderPickShopifyPhone, [OrderPickShopifyEmail] = @OrderPickShopifyEmail, [OrderPickNotes] = @OrderPickNotes, [OrderPickTotalIncTax] = @OrderPickTotalIncTax, [OrderPickTotalTax] = @OrderPickTotalTax, [OrderPickShippingTotalIncTax] = @OrderPickShippingTotalIncTax, [OrderPickShippingTotalTax] = @OrderPickShippingTotalTax, [SaleID] = @SaleID, [OrderPickComplete] = @OrderPickComplete, [OrderPickUploaded] = @OrderPickUploaded" & vbNewLine &
                 "WHERE [OrderPickID] = @OrderPickID"

        scCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        With scCommand.Parameters
            .Add("@OrderPickCreated", SqlDbType.DateTime)
            .Add("@OrderPickDownloaded", SqlDbType.DateTime)
            .Add("@OrderPickShopifyID", SqlDbType.BigInt)
            .Add("@OrderPickShopifyOrderNo", SqlDbType.NVarChar)
            .Add("@OrderPickShopifyFirstName", SqlDbType.NVarChar)
            .Add("@OrderPickShopifyLastName", SqlDbType.NVarChar)
            .Add("@OrderPickShopifyCompany", SqlDbType.NVarChar)
            .Add("@OrderPickShopifyPhone", SqlDbType.NVarChar)
            .Add("@OrderPickShopifyEmail", SqlDbType.NVarChar)
            .Add("@OrderPickNotes", SqlDbType.NVarChar)
            .Add("@OrderPickTotalIncTax", SqlDbType.Decimal)
            .Add("@OrderPickTotalTax", SqlDbType.Decimal)
            .Add("@OrderPickShippingTotalIncTax", SqlDbType.Decimal)
            .Add("@OrderPickShippingTotalTax", SqlDbType.Decimal)
            .Add("@SaleID", SqlDbType.BigInt)
            .Add("@OrderPickComplete", SqlDbType.Bit)
            .Add("@OrderPickUploaded", SqlDbType.Bit)
            .Add("@OrderPickID", SqlDbType.UniqueIdentifier)
        End With
        Return scCommand
    End Function

    ''' <summary>
    ''' Returns a command with one unset parameter that SetParamsDelete fills. Save and Delete
    ''' dispose it through Using.
    ''' </summary>
    Private Shared Function CreateDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String
        Dim scCommand As SqlCommand

        strSQL = "DELETE FROM [PosShopifyOrderPick]" & vbNewLine &
                 "WHERE [OrderPickID] = @OrderPickID"

        scCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        With scCommand.Parameters
            .Add("@OrderPickID", SqlDbType.UniqueIdentifier)
        End With
        Return scCommand
    End Function

    ''' <summary>
    ''' Builds the MERGE text from the three flags, each adding one WHEN clause. The callers shown
    ''' always pass blnInsert and blnUpdate as True, so the statement always has actions to run.
    ''' </summary>
    Private Shared Function CreateBulkMerge(ByVal blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String
        Dim scCommand As SqlCommand

        ' Rows match on OrderPickID only. If two source rows with the same ID match one table row,
        ' SQL Server rejects the MERGE, so a list must not repeat an ID.
        strSQL = "MERGE INTO [PosShopifyOrderPick] AS d" & vbNewLine &
                 "USING [#Source] AS s" & vbNewLine &
                 "ON d.[OrderPickID] = s.[OrderPickID]" & vbNewLine

        If blnInsert Then
            strSQL = strSQL & "WHEN NOT MATCHED BY TARGET THEN INSERT ([OrderPickID], [OrderPickCreated], [OrderPickDownloaded], [OrderPickShopifyID], [OrderPickShopifyOrderNo], [OrderPickShopifyFirstName], [OrderPickShopifyLastName], [OrderPickShopifyCompany], [OrderPickShopifyPhone], [OrderPickShopifyEmail], [OrderPickNotes], [OrderPickTotalIncTax], [OrderPickTotalTax], [OrderPickShippingTotalIncTax], [OrderPickShippingTotalTax], [SaleID], [OrderPickComplete], [OrderPickUploaded]) VALUES (s.[OrderPickID], s.[OrderPickCreated], s.[OrderPickDownloaded], s.[OrderPickShopifyID], s.[OrderPickShopifyOrderNo], s.[OrderPickShopifyFirstName], s.[OrderPickShopifyLastName], s.[OrderPickShopifyCompany], s.[OrderPickShopifyPhone], s.[OrderPickShopifyEmail], s.[OrderPickNotes], s.[OrderPickTotalIncTax], s.[OrderPickTotalTax], s.[OrderPickShippingTotalIncTax], s.[OrderPickShippingTotalTax], s.[SaleID], s.[OrderPickComplete], s.[OrderPickUploaded])" & vbNewLine
        End If

        If blnDelete Then
            ' Deletes table rows with no counterpart in #Source. Only Sync and SyncAsync pass this
            ' flag as True.
            strSQL = strSQL & "WHEN NOT MATCHED BY SOURCE THEN DELETE" & vbNewLine
        End If

        If blnUpdate Then
            ' Every non-key column is overwritten from the source, including OrderPickCreated. A
            ' matched row therefore takes all of the record's values, not only the changed ones.
            strSQL = strSQL & "WHEN MATCHED THEN UPDATE SET d.[OrderPickCreated] = s.[OrderPickCreated], d.[OrderPickDownloaded] = s.[OrderPickDownloaded], d.[OrderPickShopifyID] = s.[OrderPickShopifyID], d.[OrderPickShopifyOrderNo] = s.[OrderPickShopifyOrderNo], d.[OrderPickShopifyFirstName] = s.[OrderPickShopifyFirstName], d.[OrderPickShopifyLastName] = s.[OrderPickShopifyLastName], d.[OrderPickShopifyCompany] = s.[OrderPickShopifyCompany], d.[OrderPickShopifyPhone] = s.[OrderPickShopifyPhone], d.[OrderPickShopifyEmail] = s.[OrderPickShopifyEmail], d.[OrderPickNotes] = s.[OrderPickNotes], d.[OrderPickTotalIncTax] = s.[OrderPickTotalIncTax], d.[OrderPickTotalTax] = s.[OrderPickTotalTax], d.[OrderPickShippingTotalIncTax] = s.[OrderPickShippingTotalIncTax], d.[OrderPickShippingTotalTax] = s.[OrderPickShippingTotalTax], d.[SaleID] = s.[SaleID], d.[OrderPickComplete] = s.[OrderPickComplete], d.[OrderPickUploaded] = s.[OrderPickUploaded]" & vbNewLine
        End If

        ' MERGE must be ended by a semicolon before the next statement in the batch. For rows
        ' removed by NOT MATCHED BY SOURCE there is no source row, so the index written to #Output
        ' is NULL.
        strSQL = strSQL & "OUTPUT s.[__RecordIndex__] INTO [#Output];" & vbNewLine
        ' The batch ends by selecting #Output. ExecuteNonQuery discards that result set.
        strSQL = strSQL & "SELECT * FROM [#Output]"
        scCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT

        Return scCommand
    End Function
    ''' <summary>
    ''' A DELETE with a join removes each table row whose OrderPickID appears in #Source. No
    ''' parameters are needed because the IDs come from the temp table.
    ''' </summary>
    Private Shared Function CreateBulkDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String
        Dim scCommand As SqlCommand

        strSQL = "DELETE d" & vbNewLine &
                 "FROM [PosShopifyOrderPick] d" & vbNewLine &
                 "INNER JOIN [#Source] s ON d.[OrderPickID] = s.[OrderPickID]"

        scCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT

        Return scCommand
    End Function

#End Region

#Region " Async Methods "

#Disable Warning BC42301 ' XML comment block must be immediately preceded by a valid XML element declaration. XML parsing error: whitespace is not allowed at this location
    ''' <summary>
#Enable Warning BC42301 ' XML comment block must be immediately preceded by a valid XML element declaration. XML parsing error: whitespace is not allowed at this location
    ''' Deletes a list of PosShopifyOrderPicks
    ''' </summary>
    ''' <param name="lstRecords">List of PosShopifyOrderPicks</param>
    ''' <param name="scConnection">Connection to use to delete the data</param>
    ''' <param name="stTransaction">Transaction to use to delete the data or nothing</param>
    ''' <returns>The number of records deleted</returns>
    Public Shared Async Function DeleteAsync(ByVal lstRecords As List(Of PosShopifyOrderPick), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        ' Awaits the same staged delete that Delete runs synchronously, with the same return
        ' count.
        Return Await BulkDeleteAsync(lstRecords.ToArray, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Same steps and rules as BulkMerge. The CREATE statements and the MERGE are awaited, while
    ''' the bulk copy and the DROP statements in the Finally blocks run synchronously.
    ''' </summary>
    Private Shared Async Function BulkMergeAsync(ByVal atRecords As PosShopifyOrderPick(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Integer)
        Dim strSQL As String
        Dim drRow As DataRow

        strSQL = "CREATE TABLE [#Source] ([OrderPickID] UNIQUEIDENTIFIER, [OrderPickCreated] DATETIME, [OrderPickDownloaded] DATETIME, [OrderPickShopifyID] BIGINT, [OrderPickShopifyOrderNo] NVARCHAR(MAX), [OrderPickShopifyFirstName] NVARCHAR(MAX), [OrderPickShopifyLastName] NVARCHAR(MAX), [OrderPickShopifyCompany] NVARCHAR(MAX), [OrderPickShopifyPhone] NVARCHAR(MAX), [OrderPickShopifyEmail] NVARCHAR(MAX), [OrderPickNotes] NVARCHAR(MAX), [OrderPickTotalIncTax] DECIMAL(29,9), [OrderPickTotalTax] DECIMAL(29,9), [OrderPickShippingTotalIncTax] DECIMAL(29,9), [OrderPickShippingTotalTax] DECIMAL(29,9), [SaleID] BIGINT, [OrderPickComplete] BIT, [OrderPickUploaded] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1))"
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync
        End Using
        Try
            strSQL = "CREATE TABLE [#Output] ([__RecordIndex__] BIGINT)"
            Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.CommandTimeout = SQLTIMEOUT
                Await scCommand.ExecuteNonQueryAsync
            End Using
            Try
                Using dtSource As DataTable = CreateBulkMergeTable()
                    For Each sRecord As PosShopifyOrderPick In atRecords
                        drRow = dtSource.NewRow
                        sRecord.SetRowMerge(drRow)
                        dtSource.Rows.Add(drRow)
                    Next
                    Using bcSource As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                        bcSource.DestinationTableName = "#Source"
                        For Each colSource As DataColumn In dtSource.Columns
                            bcSource.ColumnMappings.Add(New SqlBulkCopyColumnMapping(colSource.ColumnName, colSource.ColumnName))
                        Next
                        bcSource.WriteToServer(dtSource)
                    End Using

                    Using scCommand As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, scConnection, stTransaction)
                        Return Await scCommand.ExecuteNonQueryAsync
                    End Using
                End Using
            Finally
                ' Runs whether the awaited merge completed or threw, so the temp table is gone
                ' before the exception reaches the caller.
                strSQL = "DROP TABLE [#Output]"
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = SQLTIMEOUT
                    scCommand.ExecuteNonQuery()
                End Using
            End Try
        Finally
            strSQL = "DROP TABLE [#Source]"
            Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.CommandTimeout = SQLTIMEOUT
                scCommand.ExecuteNonQuery()
            End Using
        End Try
    End Function
    ''' <summary>
    ''' Async form of BulkDelete with the same staging, the same joined DELETE and the same cleanup.
    ''' </summary>
    Private Shared Async Function BulkDeleteAsync(ByVal atRecords As PosShopifyOrderPick(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Integer)
        Dim strSQL As String
        Dim drRow As DataRow

        strSQL = "CREATE TABLE [#Source] ([OrderPickID] UNIQUEIDENTIFIER)"
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync
        End Using
        Try
            Using dtSource As DataTable = CreateBulkDeleteTable()
                For Each sRecord As PosShopifyOrderPick In atRecords
                    drRow = dtSource.NewRow
                    sRecord.SetRowDelete(drRow)
                    dtSource.Rows.Add(drRow)
                Next

                Using bcSource As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    bcSource.DestinationTableName = "#Source"
                    For Each colSource As DataColumn In dtSource.Columns
                        bcSource.ColumnMappings.Add(New SqlBulkCopyColumnMapping(colSource.ColumnName, colSource.ColumnName))
                    Next
                    bcSource.WriteToServer(dtSource)
                End Using

                Using scCommand As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                    Return Await scCommand.ExecuteNonQueryAsync
                End Using
            End Using
        Finally
            strSQL = "DROP TABLE [#Source]"
            Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.CommandTimeout = SQLTIMEOUT
                scCommand.ExecuteNonQuery()
            End Using
        End Try
    End Function

#Disable Warning BC42301 ' XML comment block must be immediately preceded by a valid XML element declaration. XML parsing error: whitespace is not allowed at this location
    ''' <summary>
#Enable Warning BC42301 ' XML comment block must be immediately preceded by a valid XML element declaration. XML parsing error: whitespace is not allowed at this location
    ''' Loads all records in the table
    ''' </summary>
    ''' <param name="scConnection">Connection to use to load the data</param>
    ''' <param name="stTransaction">Transaction to use to load the data or nothing</param>
    ''' <returns>All records in the database.</returns>
    Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of PosShopifyOrderPick))
        Dim strSQL As String
        Dim sRecord As PosShopifyOrderPick
        Dim lstReturn As New List(Of PosShopifyOrderPick)

        strSQL = "SELECT [OrderPickID], [OrderPickCreated], [OrderPickDownloaded], [OrderPickShopifyID], [OrderPickShopifyOrderNo], [OrderPickShopifyFirstName], [OrderPickShopifyLastName], [OrderPickShopifyCompany], [OrderPickShopifyPhone], [OrderPickShopifyEmail], [OrderPickNotes], [OrderPickTotalIncTax], [OrderPickTotalTax], [OrderPickShippingTotalIncTax], [OrderPickShippingTotalTax], [SaleID], [OrderPickComplete], [OrderPickUploaded]" & vbNewLine &
               "FROM [PosShopifyOrderPick]"

        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT

            Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync
                Try
                    ' Rows are fetched with ReadAsync but built by the same ordinal constructor,
                    ' so this SELECT must keep the constructor's column order.
                    Do While Await drReader.ReadAsync
                        sRecord = New PosShopifyOrderPick(drReader)
                        lstReturn.Add(sRecord)
                    Loop
                Finally
                    drReader.Close()
                End Try
            End Using
        End Using

        Return lstReturn
    End Function
    ''' <summary>
    ''' Load a PosShopifyOrderPick based on its ID
    ''' </summary>
    ''' <param name="scConnection">Connection to use to load the data</param>
    ''' <param name="stTransaction">Transaction to use to load the data or nothing</param>
    ''' <param name="gOrderPickID">ID of the PosShopifyOrderPick</param>
    ''' <returns>The PosShopifyOrderPick as identified by the ID or nothing.</returns>
    Public Shared Async Function LoadByIDAsync(ByVal gOrderPickID As Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of PosShopifyOrderPick)
        Dim strSQL As String
        Dim sRecord As PosShopifyOrderPick = Nothing

        strSQL = "SELECT [OrderPickID], [OrderPickCreated], [OrderPickDownloaded], [OrderPickShopifyID], [OrderPickShopifyOrderNo], [OrderPickShopifyFirstName], [OrderPickShopifyLastName], [OrderPickShopifyCompany], [OrderPickShopifyPhone], [OrderPickShopifyEmail], [OrderPickNotes], [OrderPickTotalIncTax], [OrderPickTotalTax], [OrderPickShippingTotalIncTax], [OrderPickShippingTotalTax], [SaleID], [OrderPickComplete], [OrderPickUploaded]" & vbNewLine &
               "FROM [PosShopifyOrderPick]" & vbNewLine &
               "WHERE [OrderPickID] = @OrderPickID"

        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.Parameters.Add("@OrderPickID", SqlDbType.UniqueIdentifier).Value = gOrderPickID

            Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync
                Try
                    ' When no row matches, Nothing is returned, as in LoadByID.
                    If Await drReader.ReadAsync Then
                        sRecord = New PosShopifyOrderPick(drReader)
                    End If
                Finally
                    drReader.Close()
                End Try
            End Using
        End Using

        Return sRecord
    End Function

#Disable Warning BC42301 ' XML comment block must be immediately preceded by a valid XML element declaration. XML parsing error: whitespace is not allowed at this location
#Disable Warning BC42301 ' XML comment block must be immediately preceded by a valid XML element declaration. XML parsing error: whitespace is not allowed at this location
    ''' <summary>
#Enable Warning BC42301 ' XML comment block must be immediately preceded by a valid XML element declaration. XML parsing error: whitespace is not allowed at this location
#Enable Warning BC42301 ' XML comment block must be immediately preceded by a valid XML element declaration. XML parsing error: whitespace is not allowed at this location
    ''' Save the PosShopifyOrderPick
    ''' </summary>
    ''' <param name="scConnection">Connection to use to save the data</param>
    ''' <param name="stTransaction">Transaction to use to save the data or nothing</param>
    Public Async Function SaveAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
      ' Same insert-or-update choice as Save. The flags are cleared only after the awaited command
      ' completes, so a failed command leaves the record to be sent again.
      If m_blnIsNew Then
      Using scInsert As SqlCommand = CreateInsert(scConnection, stTransaction)
        SetParamsInsert(scInsert)
        Await scInsert.ExecuteNonQueryAsync()
        m_blnIsNew = False
        m_blnIsDirty = False
      End Using
    ElseIf m_blnIsDirty Then
      Using scUpdate As SqlCommand = CreateUpdate(scConnection, stTransaction)
        SetParamsUpdate(scUpdate)
        Await scUpdate.ExecuteNonQueryAsync()
        m_blnIsNew = False
        m_blnIsDirty = False
      End Using
    End If
  End Function
#Disable Warning BC42301 ' XML comment block must be immediately preceded by a valid XML element declaration. XML parsing error: whitespace is not allowed at this location
    ''' <summary>
#Enable Warning BC42301 ' XML comment block must be immediately preceded by a valid XML element declaration. XML parsing error: whitespace is not allowed at this location
    ''' Delete the PosShopifyOrderPick
    ''' </summary>
    ''' <param name="scConnection">Connection to use to delete the data</param>
    ''' <param name="stTransaction">Transaction to use to delete the data or nothing</param>
    Public Async Function DeleteAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
      ' Sends nothing for a record that was never inserted, as Delete does.
      If Not m_blnIsNew Then
      Using scDelete As SqlCommand = CreateDelete(scConnection, stTransaction)
        SetParamsDelete(scDelete)
        Await scDelete.ExecuteNonQueryAsync()
      End Using
    End If
  End Function

#Disable Warning BC42301 ' XML comment block must be immediately preceded by a valid XML element declaration. XML parsing error: whitespace is not allowed at this location
    ''' <summary>
#Enable Warning BC42301 ' XML comment block must be immediately preceded by a valid XML element declaration. XML parsing error: whitespace is not allowed at this location
    ''' Save and commit a list of PosShopifyOrderPicks
    ''' </summary>
    ''' <param name="lstRecords">List of PosShopifyOrderPicks</param>
    ''' <param name="scConnection">Connection to use to save the data</param>
    ''' <param name="stTransaction">Transaction to use to save the data or nothing</param>
    ''' <returns>The number of records saved</returns>
    Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of PosShopifyOrderPick), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Dim llMerges As LinkedList(Of PosShopifyOrderPick)
        Dim sRecord As PosShopifyOrderPick

        llMerges = New LinkedList(Of PosShopifyOrderPick)
        For Each sRecord In lstRecords
            ' Picks only new or dirty records and leaves their flags unchanged, as the synchronous
            ' list Save does.
            If sRecord.m_blnIsNew OrElse sRecord.m_blnIsDirty Then
                llMerges.AddLast(sRecord)
            End If
        Next

        ' Insert and update without delete, so table rows missing from the list are kept.
        Return Await BulkMergeAsync(llMerges.ToArray, True, True, False, scConnection, stTransaction)
    End Function

#Disable Warning BC42301 ' XML comment block must be immediately preceded by a valid XML element declaration. XML parsing error: whitespace is not allowed at this location
    ''' <summary>
#Enable Warning BC42301 ' XML comment block must be immediately preceded by a valid XML element declaration. XML parsing error: whitespace is not allowed at this location
    ''' Save and commit a list of PosShopifyOrderPicks
    ''' </summary>
    ''' <param name="lstRecords">List of PosShopifyOrderPicks</param>
    ''' <param name="scConnection">Connection to use to save the data</param>
    ''' <param name="stTransaction">Transaction to use to save the data or nothing</param>
    ''' <returns>The number of records saved</returns>
    Public Shared Async Function SyncAsync(ByVal lstRecords As List(Of PosShopifyOrderPick), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        ' Sends every record and deletes each table row whose ID is not among them. An empty list
        ' removes every row.
        Return Await BulkMergeAsync(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

#End Region
End Class
