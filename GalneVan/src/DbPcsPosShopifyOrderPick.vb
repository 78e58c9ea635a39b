' Maps one row of the PosShopifyOrderPick table onto an object with change tracking, and moves
' such objects between memory and SQL Server through ADO.NET. Single records are read through
' SqlDataReader constructors and written with per-row INSERT, UPDATE or DELETE commands, chosen
' from the new and dirty flags. Lists are written in bulk in three steps. SqlBulkCopy first copies
' the records into a #Source temp table on the same connection. One MERGE or joined DELETE then
' applies them, and the MERGE's OUTPUT rows are tallied into a Changes value. The temp table is
' created, filled, used and dropped in that order on one connection, so bulk calls on the same
' connection cannot overlap; the asynchronous twins follow the same steps.
Option Strict On
Option Explicit On

Imports System.ComponentModel

''' <summary>
''' Each instance holds one row. m_blnIsNew and m_blnIsDirty decide what Save writes. Property
''' setters raise PropertyChanged only when the value really changes, so bound views get no
''' redundant events.
''' </summary>
Public Class DbPcsPosShopifyOrderPick
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Raised by every property setter after its field is updated, with the property name passed as
    ''' text. That text must equal the property name for data binding to pick it up.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' CommandTimeout counts seconds, so 30 is 30 seconds. The SqlBulkCopy instances keep their
    ''' own timeout and do not use this value.
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30
    ''' <summary>
    ''' Name of the extra bit column carried in both the upload DataTable and the #Source temp
    ''' table. The MERGE updates a matched row only where this column is 1, so the spelling must
    ''' stay the same in the table definition, the DataTable and the MERGE text.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    ''' <summary>
    ''' Primary key. The public constructor fills it with a new GUID, so a new record has its key on
    ''' the client before it is inserted.
    ''' </summary>
    Dim m_gOrderPickID As Guid
    Dim m_dOrderPickCreated As Date
    Dim m_dOrderPickDownloaded As Date
    Dim m_lngOrderPickShopifyID As Long
    Dim m_strOrderPickShopifyOrderNo As String
    Dim m_strOrderPickShopifyFirstName As String
    Dim m_strOrderPickShopifyLastName As String
    Dim m_strOrderPickShopifyCompany As String
    Dim m_strOrderPickShopifyPhone As String
    Dim m_strOrderPickShopifyEmail As String
    Dim m_strOrderPickNotes As String
    Dim m_decOrderPickTotalIncTax As Decimal
    Dim m_decOrderPickTotalTax As Decimal
    Dim m_decOrderPickShippingTotalIncTax As Decimal
    Dim m_decOrderPickShippingTotalTax As Decimal
    ''' <summary>
    ''' Nullable because the column allows NULL. Every write path turns Nothing into DBNull.Value,
    ''' and both reader constructors turn DBNull back into Nothing.
    ''' </summary>
    Dim m_lngSaleID As Nullable(Of Long)
    Dim m_blnOrderPickComplete As Boolean
    Dim m_blnOrderPickUploaded As Boolean

    ''' <summary>
    ''' True only for objects built by the public parameterless constructor, until a save succeeds.
    ''' It makes Save insert rather than update, and it makes Delete send nothing.
    ''' </summary>
    Dim m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by every setter except the key's, and cleared after a successful save. Save skips
    ''' records that are neither new nor dirty, and the bulk paths send such records with
    ''' __MODIFIED__ = 0.
    ''' </summary>
    Dim m_blnIsDirty As Boolean

    ''' <summary>
    ''' Bracketed column names, in the same order that the positional reader constructor expects and
    ''' that CreateSelect lists them. Keep all three in step when a column is added.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields() As String = {
        "[OrderPickID]",
        "[OrderPickCreated]",
        "[OrderPickDownloaded]",
        "[OrderPickShopifyID]",
        "[OrderPickShopifyOrderNo]",
        "[OrderPickShopifyFirstName]",
        "[OrderPickShopifyLastName]",
        "[OrderPickShopifyCompany]",
        "[OrderPickShopifyPhone]",
        "[OrderPickShopifyEmail]",
        "[OrderPickNotes]",
        "[OrderPickTotalIncTax]",
        "[OrderPickTotalTax]",
        "[OrderPickShippingTotalIncTax]",
        "[OrderPickShippingTotalTax]",
        "[SaleID]",
        "[OrderPickComplete]",
        "[OrderPickUploaded]"}

    ''' <summary>
    ''' Changing the key raises PropertyChanged but does not set the dirty flag, so on its own it
    ''' gives Save nothing to write. When another field is dirty, the UPDATE's WHERE clause uses the
    ''' new key.
    ''' </summary>
    Public Property OrderPickID As Guid
        Get
            Return m_gOrderPickID
        End Get
        Set(value As Guid)
            ' Object.Equals compares the boxed values, so assigning the same value again is a
            ' no-op: no event and no dirty mark.
            If Not Object.Equals(m_gOrderPickID, value) Then
                m_gOrderPickID = value
                RaisePropertyChanged("OrderPickID")
            End If
        End Set
    End Property

    Public Property OrderPickCreated As Date
        Get
            Return m_dOrderPickCreated
        End Get
        Set(value As Date)
            ' DateTime equality compares ticks only, so two values that differ only in Kind count
            ' as equal and do not mark the record dirty.
            If Not Object.Equals(m_dOrderPickCreated, value) Then
                m_dOrderPickCreated = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickCreated")
            End If
        End Set
    End Property

    Public Property OrderPickDownloaded As Date
        Get
            Return m_dOrderPickDownloaded
        End Get
        Set(value As Date)
            If Not Object.Equals(m_dOrderPickDownloaded, value) Then
                m_dOrderPickDownloaded = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickDownloaded")
            End If
        End Set
    End Property

    Public Property OrderPickShopifyID As Long
        Get
            Return m_lngOrderPickShopifyID
        End Get
        Set(value As Long)
            If Not Object.Equals(m_lngOrderPickShopifyID, value) Then
                m_lngOrderPickShopifyID = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickShopifyID")
            End If
        End Set
    End Property

    Public Property OrderPickShopifyOrderNo As String
        Get
            Return m_strOrderPickShopifyOrderNo
        End Get
        Set(value As String)
            ' For strings Object.Equals is a value comparison, but Nothing and an empty string
            ' count as different. Swapping one for the other therefore raises the event and marks
            ' the record dirty.
            If Not Object.Equals(m_strOrderPickShopifyOrderNo, value) Then
                m_strOrderPickShopifyOrderNo = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickShopifyOrderNo")
            End If
        End Set
    End Property

    Public Property OrderPickShopifyFirstName As String
        Get
            Return m_strOrderPickShopifyFirstName
        End Get
        Set(value As String)
            If Not Object.Equals(m_strOrderPickShopifyFirstName, value) Then
                m_strOrderPickShopifyFirstName = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickShopifyFirstName")
            End If
        End Set
    End Property

    Public Property OrderPickShopifyLastName As String
        Get
            Return m_strOrderPickShopifyLastName
        End Get
        Set(value As String)
            If Not Object.Equals(m_strOrderPickShopifyLastName, value) Then
                m_strOrderPickShopifyLastName = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickShopifyLastName")
            End If
        End Set
    End Property

    Public Property OrderPickShopifyCompany As String
        Get
            Return m_strOrderPickShopifyCompany
        End Get
        Set(value As String)
            If Not Object.Equals(m_strOrderPickShopifyCompany, value) Then
                m_strOrderPickShopifyCompany = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickShopifyCompany")
            End If
        End Set
    End Property

    Public Property OrderPickShopifyPhone As String
        Get
            Return m_strOrderPickShopifyPhone
        End Get
        Set(value As String)
            If Not Object.Equals(m_strOrderPickShopifyPhone, value) Then
                m_strOrderPickShopifyPhone = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickShopifyPhone")
            End If
        End Set
    End Property

    Public Property OrderPickShopifyEmail As String
        Get
            Return m_strOrderPickShopifyEmail
        End Get
        Set(value As String)
            If Not Object.Equals(m_strOrderPickShopifyEmail, value) Then
                m_strOrderPickShopifyEmail = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickShopifyEmail")
            End If
        End Set
    End Property

    Public Property OrderPickNotes As String
        Get
            Return m_strOrderPickNotes
        End Get
        Set(value As String)
            If Not Object.Equals(m_strOrderPickNotes, value) Then
                m_strOrderPickNotes = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickNotes")
            End If
        End Set
    End Property

    Public Property OrderPickTotalIncTax As Decimal
        Get
            Return m_decOrderPickTotalIncTax
        End Get
        Set(value As Decimal)
            ' Decimal equality ignores trailing zeros, so setting 1.00 over 1.0 counts as no
            ' change.
            If Not Object.Equals(m_decOrderPickTotalIncTax, value) Then
                m_decOrderPickTotalIncTax = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickTotalIncTax")
            End If
        End Set
    End Property

    Public Property OrderPickTotalTax As Decimal
        Get
            Return m_decOrderPickTotalTax
        End Get
        Set(value As Decimal)
            If Not Object.Equals(m_decOrderPickTotalTax, value) Then
                m_decOrderPickTotalTax = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickTotalTax")
            End If
        End Set
    End Property

    Public Property OrderPickShippingTotalIncTax As Decimal
        Get
            Return m_decOrderPickShippingTotalIncTax
        End Get
        Set(value As Decimal)
            If Not Object.Equals(m_decOrderPickShippingTotalIncTax, value) Then
                m_decOrderPickShippingTotalIncTax = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickShippingTotalIncTax")
            End If
        End Set
    End Property

    Public Property OrderPickShippingTotalTax As Decimal
        Get
            Return m_decOrderPickShippingTotalTax
        End Get
        Set(value As Decimal)
            If Not Object.Equals(m_decOrderPickShippingTotalTax, value) Then
                m_decOrderPickShippingTotalTax = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickShippingTotalTax")
            End If
        End Set
    End Property

    Public Property SaleID As Nullable(Of Long)
        Get
            Return m_lngSaleID
        End Get
        Set(value As Nullable(Of Long))
            ' Boxing a Nullable without a value gives Nothing. So Nothing compared with Nothing is
            ' equal, while a number compared with Nothing is a change.
            If Not Object.Equals(m_lngSaleID, value) Then
                m_lngSaleID = value
                m_blnIsDirty = True
                RaisePropertyChanged("SaleID")
            End If
        End Set
    End Property

    Public Property OrderPickComplete As Boolean
        Get
            Return m_blnOrderPickComplete
        End Get
        Set(value As Boolean)
            If Not Object.Equals(m_blnOrderPickComplete, value) Then
                m_blnOrderPickComplete = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickComplete")
            End If
        End Set
    End Property

    Public Property OrderPickUploaded As Boolean
        Get
            Return m_blnOrderPickUploaded
        End Get
        Set(value As Boolean)
            If Not Object.Equals(m_blnOrderPickUploaded, value) Then
                m_blnOrderPickUploaded = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickUploaded")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds a new, unsaved record with a fresh key. The dirty flag stays False, but Save still
    ''' inserts because m_blnIsNew is True. All other fields keep their defaults, with strings as
    ''' Nothing, until they are set.
    ''' </summary>
    Public Sub New()
        m_gOrderPickID = Guid.NewGuid()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads a row by column position, so the reader's columns must come in CreateSelect's order;
    ''' the load helpers use this constructor. Both flags stay False, so the record counts as
    ''' existing and clean.
    ''' </summary>
    Protected Sub New(drReader As SqlClient.SqlDataReader)
        m_gOrderPickID = CType(drReader(0), Guid)
        m_dOrderPickCreated = CType(drReader(1), Date)
        m_dOrderPickDownloaded = CType(drReader(2), Date)
        m_lngOrderPickShopifyID = CType(drReader(3), Long)
        m_strOrderPickShopifyOrderNo = CType(drReader(4), String)
        m_strOrderPickShopifyFirstName = CType(drReader(5), String)
        m_strOrderPickShopifyLastName = CType(drReader(6), String)
        m_strOrderPickShopifyCompany = CType(drReader(7), String)
        m_strOrderPickShopifyPhone = CType(drReader(8), String)
        m_strOrderPickShopifyEmail = CType(drReader(9), String)
        m_strOrderPickNotes = CType(drReader(10), String)
        m_decOrderPickTotalIncTax = CType(drReader(11), Decimal)
        m_decOrderPickTotalTax = CType(drReader(12), Decimal)
        m_decOrderPickShippingTotalIncTax = CType(drReader(13), Decimal)
        m_decOrderPickShippingTotalTax = CType(drReader(14), Decimal)
        ' SaleID is the only column checked for DBNull here, so a NULL becomes an empty Long?
        ' instead of failing the cast.
        m_lngSaleID = If(drReader.IsDBNull(15), Nothing, New Long?(CLng(drReader(15))))
        m_blnOrderPickComplete = CType(drReader(16), Boolean)
        m_blnOrderPickUploaded = CType(drReader(17), Boolean)
    End Sub

    ''' <summary>
    ''' Reads a row through the positions held in an Ordinals object, so a query may return the
    ''' columns in any order, with a name prefix, or only some of them. A field whose ordinal is -1
    ''' is not read and keeps its default. The record is treated as existing and clean.
    ''' </summary>
    Public Sub New(drReader As SqlClient.SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldOrderPickID > -1 Then m_gOrderPickID = CType(drReader(oOrdinals.FieldOrderPickID), Guid)
        If oOrdinals.FieldOrderPickCreated > -1 Then m_dOrderPickCreated = CType(drReader(oOrdinals.FieldOrderPickCreated), Date)
        If oOrdinals.FieldOrderPickDownloaded > -1 Then m_dOrderPickDownloaded = CType(drReader(oOrdinals.FieldOrderPickDownloaded), Date)
        If oOrdinals.FieldOrderPickShopifyID > -1 Then m_lngOrderPickShopifyID = CType(drReader(oOrdinals.FieldOrderPickShopifyID), Long)
        If oOrdinals.FieldOrderPickShopifyOrderNo > -1 Then m_strOrderPickShopifyOrderNo = CType(drReader(oOrdinals.FieldOrderPickShopifyOrderNo), String)
        If oOrdinals.FieldOrderPickShopifyFirstName > -1 Then m_strOrderPickShopifyFirstName = CType(drReader(oOrdinals.FieldOrderPickShopifyFirstName), String)
        If oOrdinals.FieldOrderPickShopifyLastName > -1 Then m_strOrderPickShopifyLastName = CType(drReader(oOrdinals.FieldOrderPickShopifyLastName), String)
        If oOrdinals.FieldOrderPickShopifyCompany > -1 Then m_strOrderPickShopifyCompany = CType(drReader(oOrdinals.FieldOrderPickShopifyCompany), String)
        If oOrdinals.FieldOrderPickShopifyPhone > -1 Then m_strOrderPickShopifyPhone = CType(drReader(oOrdinals.FieldOrderPickShopifyPhone), String)
        If oOrdinals.FieldOrderPickShopifyEmail > -1 Then m_strOrderPickShopifyEmail = CType(drReader(oOrdinals.FieldOrderPickShopifyEmail), String)
        If oOrdinals.FieldOrderPickNotes > -1 Then m_strOrderPickNotes = CType(drReader(oOrdinals.FieldOrderPickNotes), String)
        If oOrdinals.FieldOrderPickTotalIncTax > -1 Then m_decOrderPickTotalIncTax = CType(drReader(oOrdinals.FieldOrderPickTotalIncTax), Decimal)
        If oOrdinals.FieldOrderPickTotalTax > -1 Then m_decOrderPickTotalTax = CType(drReader(oOrdinals.FieldOrderPickTotalTax), Decimal)
        If oOrdinals.FieldOrderPickShippingTotalIncTax > -1 Then m_decOrderPickShippingTotalIncTax = CType(drReader(oOrdinals.FieldOrderPickShippingTotalIncTax), Decimal)
        If oOrdinals.FieldOrderPickShippingTotalTax > -1 Then m_decOrderPickShippingTotalTax = CType(drReader(oOrdinals.FieldOrderPickShippingTotalTax), Decimal)
        ' As in the positional constructor, only SaleID maps DBNull to Nothing.
        If oOrdinals.FieldSaleID > -1 Then m_lngSaleID = If(drReader.IsDBNull(oOrdinals.FieldSaleID), Nothing, New Long?(CLng(drReader(oOrdinals.FieldSaleID))))
        If oOrdinals.FieldOrderPickComplete > -1 Then m_blnOrderPickComplete = CType(drReader(oOrdinals.FieldOrderPickComplete), Boolean)
        If oOrdinals.FieldOrderPickUploaded > -1 Then m_blnOrderPickUploaded = CType(drReader(oOrdinals.FieldOrderPickUploaded), Boolean)
    End Sub

    Protected Sub RaisePropertyChanged(strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

    ''' <summary>
    ''' Fills the INSERT's parameters by index. This relies on CreateInsert adding them in exactly
    ''' this order, so the two methods must change together.
    ''' </summary>
    Protected Sub SetParamsInsert(scCommand As SqlClient.SqlCommand)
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
        ' Nothing must become DBNull.Value, because a SqlParameter whose Value is Nothing is not
        ' sent as SQL NULL. The CType to Object gives both branches of If a common type.
        scCommand.Parameters(15).Value = If(m_lngSaleID Is Nothing, DBNull.Value, CType(m_lngSaleID, Object))
        scCommand.Parameters(16).Value = m_blnOrderPickComplete
        scCommand.Parameters(17).Value = m_blnOrderPickUploaded
    End Sub

    ''' <summary>
    ''' Uses the same order as SetParamsInsert, with the key at index 0. The UPDATE uses the key
    ''' only in its WHERE clause. The server binds parameters by name, so their position in the SQL
    ''' text does not matter, only their position in the collection.
    ''' </summary>
    Protected Sub SetParamsUpdate(scCommand As SqlClient.SqlCommand)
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
        scCommand.Parameters(15).Value = If(m_lngSaleID Is Nothing, DBNull.Value, CType(m_lngSaleID, Object))
        scCommand.Parameters(16).Value = m_blnOrderPickComplete
        scCommand.Parameters(17).Value = m_blnOrderPickUploaded
    End Sub

    Protected Sub SetParamsDelete(scCommand As SqlClient.SqlCommand)
        scCommand.Parameters(0).Value = m_gOrderPickID
    End Sub

    ''' <summary>
    ''' Copies the record into a row of the CreateBulkMergeTable table by column index, so the order
    ''' must match that table's columns. Index 18 is the __MODIFIED__ flag.
    ''' </summary>
    Protected Sub SetRowMerge(drRow As DataRow)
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
        drRow(15) = If(m_lngSaleID Is Nothing, DBNull.Value, CType(m_lngSaleID, Object))
        drRow(16) = m_blnOrderPickComplete
        drRow(17) = m_blnOrderPickUploaded
        ' A clean record sent by Sync gets 0 here, so the MERGE leaves its matching row untouched.
        ' Inserts do not read the flag. So a new record that is not dirty, and whose key already
        ' exists in the table, is matched and not written.
        drRow(18) = m_blnIsDirty
    End Sub

    Protected Sub SetRowDelete(drRow As DataRow)
        drRow(0) = m_gOrderPickID
    End Sub

    ''' <summary>
    ''' Counts all rows in the table. COUNT(*) comes back as an int, which the CType unboxes.
    ''' </summary>
    Public Shared Function GetCount(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Integer
        Using scCommand As SqlClient.SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CType(LoadFromScalar(scCommand), Integer)
        End Using
    End Function

    ''' <summary>
    ''' Reads every row, in no stated order, into new clean records.
    ''' </summary>
    Public Shared Function LoadAll(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As List(Of DbPcsPosShopifyOrderPick)
        Using scCommand As SqlClient.SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Returns the record with the given key, or Nothing when no row matches.
    ''' </summary>
    Public Shared Function LoadByID(gOrderPickID As Guid, scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As DbPcsPosShopifyOrderPick
        Using scCommand As SqlClient.SqlCommand = CreateSelect(New String() {
            "[OrderPickID] = @OrderPickID"
        }, New SqlClient.SqlParameter() {
            CreateParam("@OrderPickID", SqlDbType.UniqueIdentifier, gOrderPickID)
        }, Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Writes one record with a single command: INSERT when new, UPDATE by key when dirty, nothing
    ''' otherwise. The flags are cleared only after ExecuteNonQuery returns, so a failed command
    ''' leaves them set and a retry repeats the same statement. An UPDATE that matches no row raises
    ''' no error and still clears the flags.
    ''' </summary>
    Public Sub Save(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing)
        If m_blnIsNew Then
            Using scCommand As SqlClient.SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                scCommand.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            Using scCommand As SqlClient.SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCommand)
                scCommand.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Deletes this record's row by key. A new record has no row yet, so nothing is sent. The flags
    ''' are left as they were after the delete.
    ''' </summary>
    Public Sub Delete(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing)
        If m_blnIsNew Then Return

        Using scCommand As SqlClient.SqlCommand = CreateDelete(scConnection, stTransaction)
            SetParamsDelete(scCommand)
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Bulk save. Keeps only new or dirty records, then merges them with insert and update enabled
    ''' and delete disabled, so rows missing from the list stay in the table. A list that is empty
    ''' or fully clean still runs the temp-table steps and returns zero counts.
    ''' </summary>
    Public Shared Function Save(lstRecords As List(Of DbPcsPosShopifyOrderPick), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Changes
        Dim oRec As DbPcsPosShopifyOrderPick
        ' The linked list keeps the records in their original order while collecting; it becomes
        ' an array for the merge.
        Dim lstFiltered As New LinkedList(Of DbPcsPosShopifyOrderPick)

        For Each oRec In lstRecords
            If oRec.m_blnIsNew OrElse oRec.m_blnIsDirty Then
                lstFiltered.AddLast(oRec)
            End If
        Next

        ' Only the filtered records reach BulkMerge, so only they have their flags cleared on
        ' success.
        Return BulkMerge(lstFiltered.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Makes the table match the list. It sends every record, inserts keys the table lacks, updates
    ''' rows whose record is dirty, and deletes every table row whose key is not in the list. For
    ''' example, with rows A, B and C in the table and a list of a dirty A plus a new D, the result
    ''' is one insert, one update and two deletes. An empty list deletes all rows.
    ''' </summary>
    Public Shared Function Sync(lstRecords As List(Of DbPcsPosShopifyOrderPick), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Changes
        Return BulkMerge(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Deletes the rows whose keys appear in the list and returns how many table rows were removed.
    ''' Records whose key is not in the table add nothing to the count.
    ''' </summary>
    Public Shared Function Delete(lstRecords As List(Of DbPcsPosShopifyOrderPick), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Integer
        Return BulkDelete(lstRecords.ToArray, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Runs one bulk merge: create #Source, upload the records, run the MERGE and tally its
    ''' actions, then drop #Source. The create sits before the Try, so if it fails there is no table
    ''' to drop and the error leaves directly. Any later error is held while cleanup runs, then
    ''' thrown again. The records' flags are cleared only when every step succeeded.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords() As DbPcsPosShopifyOrderPick, blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Changes
        Dim exErr As Exception = Nothing

        CreateMergeSourceTempTable(scConnection, stTransaction)

        Try
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

            Using scMerge As SqlClient.SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                ' Assigning to the function name sets the return value without leaving, so the
                ' Using and the Finally still run.
                BulkMerge = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch exThrown As Exception
            ' The exception is kept rather than rethrown at once, so that the Finally can tell
            ' whether an error occurred when it decides about dropping the table.
            exErr = exThrown
        Finally
            ' The table is dropped here on success, or when there is no transaction. After a
            ' failure inside the caller's transaction it is left in place; rolling back that
            ' transaction also discards the temp table created inside it.
            If exErr Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If exErr IsNot Nothing Then
            Throw exErr
        Else
            ' Every record sent is marked as saved, including the clean ones that Sync sends.
            For Each oRec In atRecords
                oRec.m_blnIsNew = False
                oRec.m_blnIsDirty = False
            Next
        End If
    End Function

    ''' <summary>
    ''' Follows BulkMerge's create, fill, run and drop pattern, using a one-column #Source of keys
    ''' and a joined DELETE. It returns the DELETE's rows-affected count. The records' flags are not
    ''' changed.
    ''' </summary>
    Protected Shared Function BulkDelete(atRecords() As DbPcsPosShopifyOrderPick, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Integer
        Dim exErr As Exception = Nothing

        CreateDeleteSourceTempTable(scConnection, stTransaction)

        Try
            Using dtBulk As DataTable = CreateBulkDeleteTable()
                Dim drRow As DataRow

                For Each oRec In atRecords
                    drRow = dtBulk.NewRow
                    oRec.SetRowDelete(drRow)
                    dtBulk.Rows.Add(drRow)
                Next

                ' SqlBulkCopy writes on the caller's connection and transaction, which lets it
                ' reach the session-local #Source table.
                Using sbcCopy As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                    Dim drColumn As DataColumn

                    sbcCopy.DestinationTableName = "#Source"

                    ' Each column is mapped by name, so the copy does not depend on the column
                    ' positions in #Source.
                    For Each drColumn In dtBulk.Columns
                        sbcCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(drColumn.ColumnName, drColumn.ColumnName))
                    Next

                    sbcCopy.WriteToServer(dtBulk)
                End Using
            End Using

            Using scDelete As SqlClient.SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' Returning from inside the Try still runs the Finally, which drops the table. The
                ' error check below is reached only when a step failed.
                Return scDelete.ExecuteNonQuery
            End Using
        Catch exThrown As Exception
            exErr = exThrown
        Finally
            If exErr Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If exErr IsNot Nothing Then
            Throw exErr
        End If
    End Function

    ''' <summary>
    ''' Reads the result set of the MERGE batch, one row per target row the MERGE touched, and
    ''' counts the action names. For example, output rows INSERT, INSERT and UPDATE give Changes(2,
    ''' 1, 0) with Total 3. Any other action name is ignored.
    ''' </summary>
    Protected Shared Function ProcessMerge(atRecords() As DbPcsPosShopifyOrderPick, scMerge As SqlClient.SqlCommand, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Changes
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        Using drReader As SqlClient.SqlDataReader = scMerge.ExecuteReader
            Try
                While drReader.Read
                    ' Lower-casing makes the comparison independent of the case in which $action
                    ' reports its words.
                    Select Case CType(drReader(0), String).ToLowerInvariant
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                End While
            Finally
                drReader.Close()
            End Try
        End Using

        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Builds an in-memory DataTable of all records and bulk copies it into #Source in one
    ''' WriteToServer call. The __RecordIndex__ identity column of #Source is not in the DataTable,
    ''' so the server numbers the rows from 0.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(atRecords() As DbPcsPosShopifyOrderPick, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
        Using dtBulk As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow

            For Each oRec In atRecords
                drRow = dtBulk.NewRow
                oRec.SetRowMerge(drRow)
                dtBulk.Rows.Add(drRow)
            Next

            Using sbcCopy As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                Dim drColumn As DataColumn

                sbcCopy.DestinationTableName = "#Source"

                For Each drColumn In dtBulk.Columns
                    sbcCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(drColumn.ColumnName, drColumn.ColumnName))
                Next

                sbcCopy.WriteToServer(dtBulk)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Creates the session-local staging table for merges, with wide NVARCHAR(MAX) strings and
    ''' DECIMAL(29,9) amounts; the MERGE later converts the values to the real column types.
    ''' __RecordIndex__ is an identity column starting at 0. __MODIFIED__ is NOT NULL, so every
    ''' uploaded row must carry the flag.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
        Const SQLCREATE As String = "CREATE TABLE [#Source] ([OrderPickID] UNIQUEIDENTIFIER, [OrderPickCreated] DATETIME, [OrderPickDownloaded] DATETIME, [OrderPickShopifyID] BIGINT, [OrderPickShopifyOrderNo] NVARCHAR(MAX), [OrderPickShopifyFirstName] NVARCHAR(MAX), [OrderPickShopifyLastName] NVARCHAR(MAX), [OrderPickShopifyCompany] NVARCHAR(MAX), [OrderPickShopifyPhone] NVARCHAR(MAX), [OrderPickShopifyEmail] NVARCHAR(MAX), [OrderPickNotes] NVARCHAR(MAX), [OrderPickTotalIncTax] DECIMAL(29,9), [OrderPickTotalTax] DECIMAL(29,9), [OrderPickShippingTotalIncTax] DECIMAL(29,9), [OrderPickShippingTotalTax] DECIMAL(29,9), [SaleID] BIGINT, [OrderPickComplete] BIT, [OrderPickUploaded] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

        Using scCreate As New SqlClient.SqlCommand(SQLCREATE, scConnection, stTransaction)
            scCreate.CommandTimeout = SQLTIMEOUT
            scCreate.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Staging table for bulk deletes, holding only keys. It shares the #Source name, so a merge
    ''' and a delete cannot be staged at the same time on one connection.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
        Const SQLCREATE As String = "CREATE TABLE [#Source] ([OrderPickID] UNIQUEIDENTIFIER)"

        Using scCreate As New SqlClient.SqlCommand(SQLCREATE, scConnection, stTransaction)
            scCreate.CommandTimeout = SQLTIMEOUT
            scCreate.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Drops whichever #Source exists; both bulk paths use it for cleanup.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
        Const SQLDROP As String = "DROP TABLE [#Source]"

        Using scDrop As New SqlClient.SqlCommand(SQLDROP, scConnection, stTransaction)
            scDrop.CommandTimeout = SQLTIMEOUT
            scDrop.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Column names here must match #Source because SqlBulkCopy maps columns by name. The column
    ''' order must match SetRowMerge, which writes by index. The DataTable's own name plays no part
    ''' in the copy, which always targets #Source.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim dtTable As New DataTable("PosShopifyOrderPick")

        dtTable.Columns.Add("OrderPickID", GetType(Guid))
        dtTable.Columns.Add("OrderPickCreated", GetType(DateTime))
        dtTable.Columns.Add("OrderPickDownloaded", GetType(DateTime))
        dtTable.Columns.Add("OrderPickShopifyID", GetType(Long))
        dtTable.Columns.Add("OrderPickShopifyOrderNo", GetType(String))
        dtTable.Columns.Add("OrderPickShopifyFirstName", GetType(String))
        dtTable.Columns.Add("OrderPickShopifyLastName", GetType(String))
        dtTable.Columns.Add("OrderPickShopifyCompany", GetType(String))
        dtTable.Columns.Add("OrderPickShopifyPhone", GetType(String))
        dtTable.Columns.Add("OrderPickShopifyEmail", GetType(String))
        dtTable.Columns.Add("OrderPickNotes", GetType(String))
        dtTable.Columns.Add("OrderPickTotalIncTax", GetType(Decimal))
        dtTable.Columns.Add("OrderPickTotalTax", GetType(Decimal))
        dtTable.Columns.Add("OrderPickShippingTotalIncTax", GetType(Decimal))
        dtTable.Columns.Add("OrderPickShippingTotalTax", GetType(Decimal))
        dtTable.Columns.Add("SaleID", GetType(Long))
        dtTable.Columns.Add("OrderPickComplete", GetType(Boolean))
        dtTable.Columns.Add("OrderPickUploaded", GetType(Boolean))
        dtTable.Columns.Add(DbPcsPosShopifyOrderPick.BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))

        Return dtTable
    End Function

    ''' <summary>
    ''' A single key column, filled by SetRowDelete.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dtTable As New DataTable("PosShopifyOrderPick")

        dtTable.Columns.Add("OrderPickID", GetType(Guid))

        Return dtTable
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing when the query returns no rows.
    ''' </summary>
    Protected Shared Function LoadFromScalar(scCommand As SqlClient.SqlCommand) As Object
        Return scCommand.ExecuteScalar
    End Function

    ''' <summary>
    ''' Builds a record from the first row only: extra rows are ignored, and no rows gives Nothing.
    ''' The Finally closes the reader even on the early Return.
    ''' </summary>
    Protected Shared Function LoadFromCommand(scCommand As SqlClient.SqlCommand) As DbPcsPosShopifyOrderPick
        Using drRecord As SqlClient.SqlDataReader = scCommand.ExecuteReader
            Try
                If drRecord.Read Then Return New DbPcsPosShopifyOrderPick(drRecord)
            Finally
                drRecord.Close()
            End Try
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Reads every row in order into a list. An empty result gives an empty list, not Nothing.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(scCommand As SqlClient.SqlCommand) As List(Of DbPcsPosShopifyOrderPick)
        Dim lstRecords As New List(Of DbPcsPosShopifyOrderPick)

        Using drRecord As SqlClient.SqlDataReader = scCommand.ExecuteReader
            Try
                While drRecord.Read
                    lstRecords.Add(New DbPcsPosShopifyOrderPick(drRecord))
                End While
            Finally
                drRecord.Close()
            End Try
        End Using

        Return lstRecords
    End Function

    ''' <summary>
    ''' Typed parameter helper. The caller passes the value already converted, with DBNull.Value for
    ''' NULL.
    ''' </summary>
    Protected Shared Function CreateParam(strName As String, sdtType As SqlDbType, objValue As Object) As SqlClient.SqlParameter
        Return New SqlClient.SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function

    ''' <summary>
    ''' Builds SELECT COUNT(*) with optional conditions, each wrapped in parentheses and joined with
    ''' AND on its own line. For example, {"a = 1", "b = 2"} gives WHERE (a = 1) AND (b = 2).
    ''' Conditions go in as raw SQL text, so values belong in aspParams.
    ''' </summary>
    Protected Shared Function CreateCount(astrWhere() As String, aspParams() As SqlClient.SqlParameter, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String = "SELECT COUNT(*)" & vbNewLine &
                               "FROM [PosShopifyOrderPick]"

        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then strSQL &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"

        CreateCount = New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
        CreateCount.CommandTimeout = DbPcsPosShopifyOrderPick.SQLTIMEOUT

        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then CreateCount.Parameters.AddRange(aspParams)
    End Function

    ''' <summary>
    ''' Overload without a row limit; the -1 passed on means no TOP clause.
    ''' </summary>
    Protected Shared Function CreateSelect(astrWhere() As String, aspParams() As SqlClient.SqlParameter, astrSort() As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Builds the SELECT used by every loader. A negative limit omits TOP, while 0 or more adds it,
    ''' so 10 gives SELECT TOP (10). The column order is the one the positional constructor reads.
    ''' Conditions are joined with AND as in CreateCount, and sort terms are joined with commas
    ''' after ORDER BY.
    ''' </summary>
    Protected Shared Function CreateSelect(astrWhere() As String, aspParams() As SqlClient.SqlParameter, astrSort() As String, intLimit As Integer, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String

        If intLimit < 0 Then
            strSQL = "SELECT "
        Else
            strSQL = "SELECT TOP (" & CStr(intLimit) & ") "
        End If

        strSQL &= "[OrderPickID], [OrderPickCreated], [OrderPickDownloaded], [OrderPickShopifyID], [OrderPickShopifyOrderNo], [OrderPickShopifyFirstName], [OrderPickShopifyLastName], [OrderPickShopifyCompany], [OrderPickShopifyPhone], [OrderPickShopifyEmail], [OrderPickNotes], [OrderPickTotalIncTax], [OrderPickTotalTax], [OrderPickShippingTotalIncTax], [OrderPickShippingTotalTax], [SaleID], [OrderPickComplete], [OrderPickUploaded]" & vbNewLine &
                  "FROM [PosShopifyOrderPick]"

        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then strSQL &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then strSQL &= vbNewLine & "ORDER BY " & String.Join(", ", astrSort)

        CreateSelect = New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
        CreateSelect.CommandTimeout = DbPcsPosShopifyOrderPick.SQLTIMEOUT

        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then CreateSelect.Parameters.AddRange(aspParams)
    End Function

    ''' <summary>
    ''' Creates the INSERT with typed, empty parameters. SetParamsInsert fills them by index, so the
    ''' order of the Add calls is part of the contract. The NVarChar parameters are given no size,
    ''' so each length is taken from the value assigned.
    ''' </summary>
    Protected Shared Function CreateInsert(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String = "INSERT INTO [PosShopifyOrderPick] ([OrderPickID], [OrderPickCreated], [OrderPickDownloaded], [OrderPickShopifyID], [OrderPickShopifyOrderNo], [OrderPickShopifyFirstName], [OrderPickShopifyLastName], [OrderPickShopifyCompany], [OrderPickShopifyPhone], [OrderPickShopifyEmail], [OrderPickNotes], [OrderPickTotalIncTax], [OrderPickTotalTax], [OrderPickShippingTotalIncTax], [OrderPickShippingTotalTax], [SaleID], [OrderPickComplete], [OrderPickUploaded])" & vbNewLine &
                               "VALUES (@OrderPickID, @OrderPickCreated, @OrderPickDownloaded, @OrderPickShopifyID, @OrderPickShopifyOrderNo, @OrderPickShopifyFirstName, @OrderPickShopifyLastName, @OrderPickShopifyCompany, @OrderPickShopifyPhone, @OrderPickShopifyEmail, @OrderPickNotes, @OrderPickTotalIncTax, @OrderPickTotalTax, @OrderPickShippingTotalIncTax, @OrderPickShippingTotalTax, @SaleID, @OrderPickComplete, @OrderPickUploaded)"
        Dim scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

        scCommand.Parameters.Add("@OrderPickID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@OrderPickCreated", SqlDbType.DateTime)
        scCommand.Parameters.Add("@OrderPickDownloaded", SqlDbType.DateTime)
        scCommand.Parameters.Add("@OrderPickShopifyID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@OrderPickShopifyOrderNo", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@OrderPickShopifyFirstName", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@OrderPickShopifyLastName", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@OrderPickShopifyCompany", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@OrderPickShopifyPhone", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@OrderPickShopifyEmail", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@OrderPickNotes", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@OrderPickTotalIncTax", SqlDbType.Decimal)
        scCommand.Parameters.Add("@OrderPickTotalTax", SqlDbType.Decimal)
        scCommand.Parameters.Add("@OrderPickShippingTotalIncTax", SqlDbType.Decimal)
        scCommand.Parameters.Add("@OrderPickShippingTotalTax", SqlDbType.Decimal)
        scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@OrderPickComplete", SqlDbType.Bit)
        scCommand.Parameters.Add("@OrderPickUploaded", SqlDbType.Bit)

        Return scCommand
    End Function

    ''' <summary>
    ''' The parameters repeat the INSERT order with the key first, even though the SQL uses the key
    ''' last: SetParamsUpdate fills them by index, while the server binds them by name. The
    ''' statement never changes the key column itself.
    ''' </summary>
    Protected Shared Function CreateUpdate(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String = "UPDATE [PosShopifyOrderPick]" & vbNewLine &
                               "SET [OrderPickCreated] = @OrderPickCreated, [OrderPickDownloaded] = @OrderPickDownloaded, [OrderPickShopifyID] = @OrderPickShopifyID, [OrderPickShopifyOrderNo] = @OrderPickShopifyOrderNo, [OrderPickShopifyFirstName] = @OrderPickShopifyFirstName, [OrderPickShopifyLastName] = @OrderPickShopifyLastName, [OrderPickShopifyCompany] = @OrderPickShopifyCompany, [OrderPickShopifyPhone] = @OrderPickShopifyPhone, [OrderPickShopifyEmail] = @OrderPickShopifyEmail, [OrderPickNotes] = @OrderPickNotes, [OrderPickTotalIncTax] = @OrderPickTotalIncTax, [OrderPickTotalTax] = @OrderPickTotalTax, [OrderPickShippingTotalIncTax] = @OrderPickShippingTotalIncTax, [OrderPickShippingTotalTax] = @OrderPickShippingTotalTax, [SaleID] = @SaleID, [OrderPickComplete] = @OrderPickComplete, [OrderPickUploaded] = @OrderPickUploaded" & vbNewLine &
                               "WHERE ([OrderPickID] = @OrderPickID)"
        Dim scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

        scCommand.Parameters.Add("@OrderPickID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@OrderPickCreated", SqlDbType.DateTime)
        scCommand.Parameters.Add("@OrderPickDownloaded", SqlDbType.DateTime)
        scCommand.Parameters.Add("@OrderPickShopifyID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@OrderPickShopifyOrderNo", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@OrderPickShopifyFirstName", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@OrderPickShopifyLastName", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@OrderPickShopifyCompany", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@OrderPickShopifyPhone", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@OrderPickShopifyEmail", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@OrderPickNotes", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@OrderPickTotalIncTax", SqlDbType.Decimal)
        scCommand.Parameters.Add("@OrderPickTotalTax", SqlDbType.Decimal)
        scCommand.Parameters.Add("@OrderPickShippingTotalIncTax", SqlDbType.Decimal)
        scCommand.Parameters.Add("@OrderPickShippingTotalTax", SqlDbType.Decimal)
        scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@OrderPickComplete", SqlDbType.Bit)
        scCommand.Parameters.Add("@OrderPickUploaded", SqlDbType.Bit)

        Return scCommand
    End Function

    Protected Shared Function CreateDelete(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String = "DELETE FROM [PosShopifyOrderPick]" & vbNewLine &
                               "WHERE [OrderPickID] = @OrderPickID"
        Dim scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

        scCommand.Parameters.Add("@OrderPickID", SqlDbType.UniqueIdentifier)

        Return scCommand
    End Function

    ''' <summary>
    ''' Builds the MERGE batch. Rows match on equal keys, and two NULL keys also match. Optional
    ''' partition fields add further equality tests and limit the delete branch to rows whose
    ''' partition columns equal @-named parameters, which the command must then carry; callers in
    ''' this class pass Nothing. The three flags turn the insert, delete and update branches on or
    ''' off. OUTPUT writes each action and source row index into a table variable, and the final
    ''' SELECT returns it for ProcessMerge.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, astrPartitionFields() As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbNewLine &
                               "MERGE INTO [PosShopifyOrderPick] AS d" & vbNewLine &
                               "USING [#Source] AS s" & vbNewLine &
                               "ON (((d.[OrderPickID] IS NOT NULL AND s.[OrderPickID] IS NOT NULL AND d.[OrderPickID] = s.[OrderPickID]) OR (d.[OrderPickID] IS NULL AND s.[OrderPickID] IS NULL)))" & vbNewLine

        ' For example, fields {"Region"} add AND (d.[Region] = s.[Region]). Column names are
        ' escaped, but the @ parameter names in the delete branch are not.
        If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then strSQL &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray) & ")" & vbNewLine

        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbNewLine
            strSQL &= "    THEN INSERT ([OrderPickID], [OrderPickCreated], [OrderPickDownloaded], [OrderPickShopifyID], [OrderPickShopifyOrderNo], [OrderPickShopifyFirstName], [OrderPickShopifyLastName], [OrderPickShopifyCompany], [OrderPickShopifyPhone], [OrderPickShopifyEmail], [OrderPickNotes], [OrderPickTotalIncTax], [OrderPickTotalTax], [OrderPickShippingTotalIncTax], [OrderPickShippingTotalTax], [SaleID], [OrderPickComplete], [OrderPickUploaded])" & vbNewLine
            strSQL &= "    VALUES (s.[OrderPickID], s.[OrderPickCreated], s.[OrderPickDownloaded], s.[OrderPickShopifyID], s.[OrderPickShopifyOrderNo], s.[OrderPickShopifyFirstName], s.[OrderPickShopifyLastName], s.[OrderPickShopifyCompany], s.[OrderPickShopifyPhone], s.[OrderPickShopifyEmail], s.[OrderPickNotes], s.[OrderPickTotalIncTax], s.[OrderPickTotalTax], s.[OrderPickShippingTotalIncTax], s.[OrderPickShippingTotalTax], s.[SaleID], s.[OrderPickComplete], s.[OrderPickUploaded])" & vbNewLine
        End If

        If blnDelete Then
            If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
                strSQL &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray) & ")" & vbNewLine
            Else
                ' Without partitions this branch deletes every table row whose key is absent from
                ' #Source, which is what makes Sync a full replacement.
                strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbNewLine
            End If

            strSQL &= "    THEN DELETE" & vbNewLine
        End If

        If blnUpdate Then
            ' Matched rows are updated only when their uploaded __MODIFIED__ bit is 1, so clean
            ' matched rows produce no output row at all.
            strSQL &= "WHEN MATCHED AND " & EscapeSqlName(DbPcsPosShopifyOrderPick.BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine
            strSQL &= "    THEN UPDATE SET d.[OrderPickCreated] = s.[OrderPickCreated], d.[OrderPickDownloaded] = s.[OrderPickDownloaded], d.[OrderPickShopifyID] = s.[OrderPickShopifyID], d.[OrderPickShopifyOrderNo] = s.[OrderPickShopifyOrderNo], d.[OrderPickShopifyFirstName] = s.[OrderPickShopifyFirstName], d.[OrderPickShopifyLastName] = s.[OrderPickShopifyLastName], d.[OrderPickShopifyCompany] = s.[OrderPickShopifyCompany], d.[OrderPickShopifyPhone] = s.[OrderPickShopifyPhone], d.[OrderPickShopifyEmail] = s.[OrderPickShopifyEmail], d.[OrderPickNotes] = s.[OrderPickNotes], d.[OrderPickTotalIncTax] = s.[OrderPickTotalIncTax], d.[OrderPickTotalTax] = s.[OrderPickTotalTax], d.[OrderPickShippingTotalIncTax] = s.[OrderPickShippingTotalIncTax], d.[OrderPickShippingTotalTax] = s.[OrderPickShippingTotalTax], d.[SaleID] = s.[SaleID], d.[OrderPickComplete] = s.[OrderPickComplete], d.[OrderPickUploaded] = s.[OrderPickUploaded]" & vbNewLine
        End If

        ' A deleted row has no source row, so its index is output as NULL. ProcessMerge reads only
        ' the action column.
        strSQL &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbNewLine
        strSQL &= "SELECT * FROM @Output"

        Return New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    ''' <summary>
    ''' Deletes every table row whose key appears in #Source, using the same NULL-aware key match as
    ''' the MERGE. Duplicate keys in the list still remove each table row only once.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String = "DELETE d" & vbNewLine &
                               "FROM [PosShopifyOrderPick] d" & vbNewLine &
                               "INNER JOIN [#Source] s ON (((d.[OrderPickID] IS NOT NULL AND s.[OrderPickID] IS NOT NULL AND d.[OrderPickID] = s.[OrderPickID]) OR (d.[OrderPickID] IS NULL AND s.[OrderPickID] IS NULL)))"

        Return New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    ''' <summary>
    ''' Wraps a name in brackets and doubles any closing bracket inside it, so a]b becomes [a]]b].
    ''' </summary>
    Protected Shared Function EscapeSqlName(strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Column positions looked up once per reader, so that the Ordinals constructor of the record
    ''' can read every row by index. A value of -1 marks a column the query did not return.
    ''' </summary>
    Public NotInheritable Class Ordinals
        Public FieldOrderPickID As Integer
        Public FieldOrderPickCreated As Integer
        Public FieldOrderPickDownloaded As Integer
        Public FieldOrderPickShopifyID As Integer
        Public FieldOrderPickShopifyOrderNo As Integer
        Public FieldOrderPickShopifyFirstName As Integer
        Public FieldOrderPickShopifyLastName As Integer
        Public FieldOrderPickShopifyCompany As Integer
        Public FieldOrderPickShopifyPhone As Integer
        Public FieldOrderPickShopifyEmail As Integer
        Public FieldOrderPickNotes As Integer
        Public FieldOrderPickTotalIncTax As Integer
        Public FieldOrderPickTotalTax As Integer
        Public FieldOrderPickShippingTotalIncTax As Integer
        Public FieldOrderPickShippingTotalTax As Integer
        Public FieldSaleID As Integer
        Public FieldOrderPickComplete As Integer
        Public FieldOrderPickUploaded As Integer

        ''' <summary>
        ''' Collects the reader's column names in order, then finds each expected name with the
        ''' optional prefix in front. List.IndexOf matches ordinally and case-sensitively and
        ''' returns the first hit. So with the prefix "p_", only a column named exactly
        ''' p_OrderPickID fills FieldOrderPickID.
        ''' </summary>
        Public Sub New(drReader As SqlClient.SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFieldNames As New List(Of String)

            For intField As Integer = 0 To drReader.FieldCount - 1
                lstFieldNames.Add(drReader.GetName(intField))
            Next

            FieldOrderPickID = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickID"))
            FieldOrderPickCreated = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickCreated"))
            FieldOrderPickDownloaded = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickDownloaded"))
            FieldOrderPickShopifyID = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickShopifyID"))
            FieldOrderPickShopifyOrderNo = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickShopifyOrderNo"))
            FieldOrderPickShopifyFirstName = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickShopifyFirstName"))
            FieldOrderPickShopifyLastName = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickShopifyLastName"))
            FieldOrderPickShopifyCompany = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickShopifyCompany"))
            FieldOrderPickShopifyPhone = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickShopifyPhone"))
            FieldOrderPickShopifyEmail = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickShopifyEmail"))
            FieldOrderPickNotes = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickNotes"))
            FieldOrderPickTotalIncTax = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickTotalIncTax"))
            FieldOrderPickTotalTax = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickTotalTax"))
            FieldOrderPickShippingTotalIncTax = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickShippingTotalIncTax"))
            FieldOrderPickShippingTotalTax = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickShippingTotalTax"))
            FieldSaleID = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "SaleID"))
            FieldOrderPickComplete = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickComplete"))
            FieldOrderPickUploaded = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickUploaded"))
        End Sub
    End Class

    ''' <summary>
    ''' Counts from one bulk merge. Total is computed once in the constructor and does not follow
    ''' later changes to the other fields.
    ''' </summary>
    Public Structure Changes
        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer

        Public Sub New(intInserted As Integer, intUpdated As Integer, intDeleted As Integer)
            Total = intInserted + intUpdated + intDeleted
            Inserted = intInserted
            Updated = intUpdated
            Deleted = intDeleted
        End Sub
    End Structure

    ''' <summary>
    ''' Async form of the instance Delete, with the same rules: nothing is sent for a new record and
    ''' the flags are left unchanged.
    ''' </summary>
    Public Async Function DeleteAsync(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task
        If m_blnIsNew Then Return

        Using scCommand As SqlClient.SqlCommand = CreateDelete(scConnection, stTransaction)
            SetParamsDelete(scCommand)
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Runs the synchronous bulk Save on a thread-pool thread instead of awaiting asynchronous I/O.
    ''' The connection and transaction must not be used for other work until the task completes.
    ''' </summary>
    Public Shared Function SaveAsync(lstRecords As List(Of DbPcsPosShopifyOrderPick), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Changes)
        Return Task.Run(Function() DbPcsPosShopifyOrderPick.Save(lstRecords, scConnection, stTransaction))
    End Function

    ''' <summary>
    ''' Async form of Sync, with the same full-replacement merge, including deletion of rows absent
    ''' from the list.
    ''' </summary>
    Public Shared Async Function SyncAsync(lstRecords As List(Of DbPcsPosShopifyOrderPick), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Changes)
        Return Await BulkMergeAsync(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Async form of the bulk Delete; it returns the number of table rows removed.
    ''' </summary>
    Public Shared Async Function DeleteAsync(lstRecords As List(Of DbPcsPosShopifyOrderPick), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Integer)
        Return Await BulkDeleteAsync(lstRecords.ToArray, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Async twin of BulkMerge, with the same order of steps and the same error and cleanup rules.
    ''' oChanges is returned only on success; on failure the stored exception is thrown first.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(atRecords() As DbPcsPosShopifyOrderPick, blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task(Of Changes)
        Dim exErr As Exception = Nothing
        Dim oChanges As Changes

        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)

        Try
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            Using scMerge As SqlClient.SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                oChanges = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch exThrown As Exception
            exErr = exThrown
        Finally
            ' Visual Basic does not allow Await inside a Finally block, so the drop here runs
            ' synchronously.
            If exErr Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If exErr IsNot Nothing Then
            Throw exErr
        Else
            For Each oRec In atRecords
                oRec.m_blnIsNew = False
                oRec.m_blnIsDirty = False
            Next
        End If

        Return oChanges
    End Function

    ''' <summary>
    ''' Async twin of BulkDelete. The count is kept in intDeleted and returned only after cleanup
    ''' and the error check.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(atRecords() As DbPcsPosShopifyOrderPick, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task(Of Integer)
        Dim exErr As Exception = Nothing
        Dim intDeleted As Integer

        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

        Try
            Using dtBulk As DataTable = CreateBulkDeleteTable()
                Dim drRow As DataRow

                For Each oRec In atRecords
                    drRow = dtBulk.NewRow
                    oRec.SetRowDelete(drRow)
                    dtBulk.Rows.Add(drRow)
                Next

                Using sbcCopy As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                    Dim drColumn As DataColumn

                    sbcCopy.DestinationTableName = "#Source"

                    For Each drColumn In dtBulk.Columns
                        sbcCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(drColumn.ColumnName, drColumn.ColumnName))
                    Next

                    Await sbcCopy.WriteToServerAsync(dtBulk)
                End Using
            End Using

            Using scDelete As SqlClient.SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                intDeleted = Await scDelete.ExecuteNonQueryAsync
            End Using
        Catch exThrown As Exception
            exErr = exThrown
        Finally
            ' Same rule as the synchronous path: the table is kept only after a failure inside a
            ' caller's transaction.
            If exErr Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If exErr IsNot Nothing Then
            Throw exErr
        End If

        Return intDeleted
    End Function

    ''' <summary>
    ''' Same tally as ProcessMerge, reading the output rows asynchronously.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(atRecords() As DbPcsPosShopifyOrderPick, scMerge As SqlClient.SqlCommand, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task(Of Changes)
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        Using drReader As SqlClient.SqlDataReader = Await scMerge.ExecuteReaderAsync
            Try
                While Await drReader.ReadAsync
                    Select Case CType(drReader(0), String).ToLowerInvariant
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                End While
            Finally
                drReader.Close()
            End Try
        End Using

        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Async form of UploadMergeRecordsToTemp. The rows are built in memory first, then copied in
    ''' one WriteToServerAsync call.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(atRecords() As DbPcsPosShopifyOrderPick, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task
        Using dtBulk As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow

            For Each oRec In atRecords
                drRow = dtBulk.NewRow
                oRec.SetRowMerge(drRow)
                dtBulk.Rows.Add(drRow)
            Next

            Using sbcCopy As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                Dim drColumn As DataColumn

                sbcCopy.DestinationTableName = "#Source"

                For Each drColumn In dtBulk.Columns
                    sbcCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(drColumn.ColumnName, drColumn.ColumnName))
                Next

                Await sbcCopy.WriteToServerAsync(dtBulk)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Same table definition as CreateMergeSourceTempTable; the two strings must stay identical, or
    ''' the two merge paths will stage different columns.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task
        Const SQLCREATE As String = "CREATE TABLE [#Source] ([OrderPickID] UNIQUEIDENTIFIER, [OrderPickCreated] DATETIME, [OrderPickDownloaded] DATETIME, [OrderPickShopifyID] BIGINT, [OrderPickShopifyOrderNo] NVARCHAR(MAX), [OrderPickShopifyFirstName] NVARCHAR(MAX), [OrderPickShopifyLastName] NVARCHAR(MAX), [OrderPickShopifyCompany] NVARCHAR(MAX), [OrderPickShopifyPhone] NVARCHAR(MAX), [OrderPickShopifyEmail] NVARCHAR(MAX), [OrderPickNotes] NVARCHAR(MAX), [OrderPickTotalIncTax] DECIMAL(29,9), [OrderPickTotalTax] DECIMAL(29,9), [OrderPickShippingTotalIncTax] DECIMAL(29,9), [OrderPickShippingTotalTax] DECIMAL(29,9), [SaleID] BIGINT, [OrderPickComplete] BIT, [OrderPickUploaded] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

        Using scCreate As New SqlClient.SqlCommand(SQLCREATE, scConnection, stTransaction)
            scCreate.CommandTimeout = SQLTIMEOUT
            Await scCreate.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Key-only staging table, the same as in CreateDeleteSourceTempTable.
    ''' </summary>
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task
        Const SQLCREATE As String = "CREATE TABLE [#Source] ([OrderPickID] UNIQUEIDENTIFIER)"

        Using scCreate As New SqlClient.SqlCommand(SQLCREATE, scConnection, stTransaction)
            scCreate.CommandTimeout = SQLTIMEOUT
            Await scCreate.ExecuteNonQueryAsync()
        End Using
    End Function

    Protected Shared Async Function DropSourceTempTableAsync(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task
        Const SQLDROP As String = "DROP TABLE [#Source]"

        Using scDrop As New SqlClient.SqlCommand(SQLDROP, scConnection, stTransaction)
            scDrop.CommandTimeout = SQLTIMEOUT
            Await scDrop.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Awaits the scalar, which is Nothing when the query returns no rows.
    ''' </summary>
    Protected Shared Async Function LoadFromScalarAsync(scCommand As SqlClient.SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync
    End Function

    ''' <summary>
    ''' Same first-row rule as LoadFromCommand. The result is held in a local, so the reader is
    ''' closed before the method returns.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(scCommand As SqlClient.SqlCommand) As Task(Of DbPcsPosShopifyOrderPick)
        Dim oRecord As DbPcsPosShopifyOrderPick = Nothing

        Using drRecord As SqlClient.SqlDataReader = Await scCommand.ExecuteReaderAsync
            Try
                If Await drRecord.ReadAsync Then oRecord = New DbPcsPosShopifyOrderPick(drRecord)
            Finally
                drRecord.Close()
            End Try
        End Using

        Return oRecord
    End Function

    ''' <summary>
    ''' Async form of LoadFromCommandList; an empty result gives an empty list.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(scCommand As SqlClient.SqlCommand) As Task(Of List(Of DbPcsPosShopifyOrderPick))
        Dim lstRecords As New List(Of DbPcsPosShopifyOrderPick)

        Using drRecord As SqlClient.SqlDataReader = Await scCommand.ExecuteReaderAsync
            Try
                While Await drRecord.ReadAsync
                    lstRecords.Add(New DbPcsPosShopifyOrderPick(drRecord))
                End While
            Finally
                drRecord.Close()
            End Try
        End Using

        Return lstRecords
    End Function

    ''' <summary>
    ''' Loads records created on or after the start of the given day. dDate.Date drops the time
    ''' part, so 14:30 becomes 00:00 of the same day, and earlier rows from that day are included.
    ''' The value is sent as a DateTime2 parameter and compared with the DATETIME column.
    ''' </summary>
    Public Shared Async Function LoadAllAfterAsync(ByVal dDate As DateTime, ByVal scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosShopifyOrderPick))
        Using scCommand As SqlClient.SqlCommand = DbPcsPosShopifyOrderPick.CreateSelect(New String() {"[OrderPickCreated] >= @OrderPickCreated"}, New SqlClient.SqlParameter() {DbPcsPosShopifyOrderPick.CreateParam("@OrderPickCreated", SqlDbType.DateTime2, dDate.Date)}, Nothing, scConnection, stTransaction)
            Return Await DbPcsPosShopifyOrderPick.LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Async form of GetCount, unboxing the int that COUNT(*) returns.
    ''' </summary>
    Public Shared Async Function GetCountAsync(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Integer)
        Using scCommand As SqlClient.SqlCommand = DbPcsPosShopifyOrderPick.CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CType(Await LoadFromScalarAsync(scCommand), Integer)
        End Using
    End Function

    Public Shared Async Function LoadAllAsync(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosShopifyOrderPick))
        Using scCommand As SqlClient.SqlCommand = DbPcsPosShopifyOrderPick.CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await DbPcsPosShopifyOrderPick.LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Async form of LoadByID; returns Nothing when no row has the key.
    ''' </summary>
    Public Shared Async Function LoadByIDAsync(gOrderPickID As Guid, scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of DbPcsPosShopifyOrderPick)
        Using scCommand As SqlClient.SqlCommand = DbPcsPosShopifyOrderPick.CreateSelect(New String() {
                    "[OrderPickID] = @OrderPickID"
                }, New SqlClient.SqlParameter() {
                    DbPcsPosShopifyOrderPick.CreateParam("@OrderPickID", SqlDbType.UniqueIdentifier, gOrderPickID)
                }, Nothing, scConnection, stTransaction)
            Return Await DbPcsPosShopifyOrderPick.LoadFromCommandAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Async form of the instance Save. It makes the same choice between insert, update and skip,
    ''' and it clears the flags only after the command completes.
    ''' </summary>
    Public Async Function SaveAsync(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task
        If m_blnIsNew Then
            Using scCommand As SqlClient.SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            Using scCommand As SqlClient.SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Function

End Class
