' Maps rows of the PosPaymentsTransaction table to objects with change tracking, and runs the SQL
' Server reads and writes for them. Rows come in through the reader constructors, either by fixed
' column positions matching CreateSelect or by name lookups held in Ordinals. Property setters
' raise PropertyChanged and set the dirty flag, and the new and dirty flags decide whether Save
' inserts, updates or does nothing. Bulk save, sync and delete stage records in a session temp
' table named #Source through SqlBulkCopy, run one MERGE or joined DELETE against it, then drop it
' unless a failure occurs inside a caller's transaction. Task-returning versions repeat the same
' steps, and the shared queries at the end read payment rows and totals by sale and by shift
' through the Sales and Payments tables.
Imports System.Data.SqlClient
Imports System.ComponentModel

Public Class DbPcsPosPaymentsTransaction
  Implements INotifyPropertyChanged

#Region " Constants"
  ''' <summary>
  ''' Applied as the CommandTimeout, in seconds, of the commands made by the Create helpers and the
  ''' temp-table helpers.
  ''' </summary>
  Public Const SQLTIMEOUT As Integer = 30
  ''' <summary>
  ''' Name of the per-row flag column in the merge staging table. It must match the [__MODIFIED__]
  ''' column in both CREATE TABLE texts, because CreateBulkMergeTable names its DataTable column
  ''' with it and SqlBulkCopy maps columns by name.
  ''' </summary>
  Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"
#End Region

#Region " Variables"
  Private m_gTransactionGuid As Guid
  Private m_lngTransactionSaleID As Long
  Private m_lngTransactionPaymentID As Long
  Private m_decTransactionAmount As Decimal
  Private m_decTransactionAmount2 As Nullable(Of Decimal)
  Private m_strTransactonReceipt As String
  Private m_strTransactionRef As String
  Private m_strTransactionAuthNo As String
  Private m_dTransactionTimestamp As Nullable(Of Date)
  Private m_blnTransactionReversed As Nullable(Of Boolean)
  Private m_blnTransactionReversal As Nullable(Of Boolean)
  Private m_gTransactionReversalOf As Nullable(Of Guid)
  Private m_decTransactionAmountRounded As Nullable(Of Decimal)
  Private m_decTransactionSurcharge As Nullable(Of Decimal)
  Private m_strTransactionGiftCardCode As String

  ''' <summary>
  ''' True only for objects made by the parameterless constructor, because both reader constructors
  ''' leave it False. Save, Delete and the bulk paths read it, and it is cleared after a successful
  ''' insert or merge.
  ''' </summary>
  Private m_blnIsNew As Boolean
  ''' <summary>
  ''' Set by every property setter except TransactionGuid's. Changing only the Guid therefore makes
  ''' Save skip the UPDATE and sends __MODIFIED__ as 0 in a merge. Cleared after a successful save
  ''' or merge.
  ''' </summary>
  Private m_blnIsDirty As Boolean

  ''' <summary>
  ''' Bracketed column names in the same order that the Protected reader constructor reads positions
  ''' 0 to 14 and that CreateSelect lists them. LoadByShiftID builds its select list from this
  ''' array, so reordering it breaks the positional mapping.
  ''' </summary>
  Public Shared ReadOnly EscapedSelectFields As String() = {"[TransactionGuid]", "[TransactionSaleID]", "[TransactionPaymentID]", "[TransactionAmount]", "[TransactionAmount2]", "[TransactonReceipt]", "[TransactionRef]", "[TransactionAuthNo]", "[TransactionTimestamp]", "[TransactionReversed]", "[TransactionReversal]", "[TransactionReversalOf]", "[TransactionAmountRounded]", "[TransactionSurcharge]", "[TransactionGiftCardCode]"}
#End Region

#Region " Property Changed Event"
  ''' <summary>
  ''' Raised through RaisePropertyChanged only when a setter actually changes the stored value.
  ''' </summary>
  Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
#End Region

#Region " Properties"
  Public Property TransactionGuid As Guid
    Get
      Return m_gTransactionGuid
    End Get
    Set(value As Guid)
      ' Object.Equals compares the boxed values, so assigning the Guid the object already holds
      ' raises no event.
      If Not Object.Equals(m_gTransactionGuid, value) Then
        m_gTransactionGuid = value
        RaisePropertyChanged("TransactionGuid")
      End If
    End Set
  End Property

  Public Property TransactionSaleID As Long
    Get
      Return m_lngTransactionSaleID
    End Get
    Set(value As Long)
      If Not Object.Equals(m_lngTransactionSaleID, value) Then
        m_lngTransactionSaleID = value
        m_blnIsDirty = True
        RaisePropertyChanged("TransactionSaleID")
      End If
    End Set
  End Property

  Public Property TransactionPaymentID As Long
    Get
      Return m_lngTransactionPaymentID
    End Get
    Set(value As Long)
      If Not Object.Equals(m_lngTransactionPaymentID, value) Then
        m_lngTransactionPaymentID = value
        m_blnIsDirty = True
        RaisePropertyChanged("TransactionPaymentID")
      End If
    End Set
  End Property

  Public Property TransactionAmount As Decimal
    Get
      Return m_decTransactionAmount
    End Get
    Set(value As Decimal)
      If Not Object.Equals(m_decTransactionAmount, value) Then
        m_decTransactionAmount = value
        m_blnIsDirty = True
        RaisePropertyChanged("TransactionAmount")
      End If
    End Set
  End Property

  Public Property TransactionAmount2 As Nullable(Of Decimal)
    Get
      Return m_decTransactionAmount2
    End Get
    Set(value As Nullable(Of Decimal))
      ' For Nullable values Object.Equals treats two empty values as equal and an empty value as
      ' different from any number. Switching between Nothing and 0 therefore counts as a change,
      ' marks the record dirty and raises the event.
      If Not Object.Equals(m_decTransactionAmount2, value) Then
        m_decTransactionAmount2 = value
        m_blnIsDirty = True
        RaisePropertyChanged("TransactionAmount2")
      End If
    End Set
  End Property

  Public Property TransactonReceipt As String
    Get
      Return m_strTransactonReceipt
    End Get
    Set(value As String)
      ' Strings compare by content, not by reference, so assigning an equal copy leaves the record
      ' clean. Going from Nothing to any string, or back, counts as a change.
      If Not Object.Equals(m_strTransactonReceipt, value) Then
        m_strTransactonReceipt = value
        m_blnIsDirty = True
        RaisePropertyChanged("TransactonReceipt")
      End If
    End Set
  End Property

  Public Property TransactionRef As String
    Get
      Return m_strTransactionRef
    End Get
    Set(value As String)
      If Not Object.Equals(m_strTransactionRef, value) Then
        m_strTransactionRef = value
        m_blnIsDirty = True
        RaisePropertyChanged("TransactionRef")
      End If
    End Set
  End Property

  Public Property TransactionAuthNo As String
    Get
      Return m_strTransactionAuthNo
    End Get
    Set(value As String)
      If Not Object.Equals(m_strTransactionAuthNo, value) Then
        m_strTransactionAuthNo = value
        m_blnIsDirty = True
        RaisePropertyChanged("TransactionAuthNo")
      End If
    End Set
  End Property

  Public Property TransactionTimestamp As Nullable(Of Date)
    Get
      Return m_dTransactionTimestamp
    End Get
    Set(value As Nullable(Of Date))
      If Not Object.Equals(m_dTransactionTimestamp, value) Then
        m_dTransactionTimestamp = value
        m_blnIsDirty = True
        RaisePropertyChanged("TransactionTimestamp")
      End If
    End Set
  End Property

  Public Property TransactionReversed As Nullable(Of Boolean)
    Get
      Return m_blnTransactionReversed
    End Get
    Set(value As Nullable(Of Boolean))
      If Not Object.Equals(m_blnTransactionReversed, value) Then
        m_blnTransactionReversed = value
        m_blnIsDirty = True
        RaisePropertyChanged("TransactionReversed")
      End If
    End Set
  End Property

  Public Property TransactionReversal As Nullable(Of Boolean)
    Get
      Return m_blnTransactionReversal
    End Get
    Set(value As Nullable(Of Boolean))
      If Not Object.Equals(m_blnTransactionReversal, value) Then
        m_blnTransactionReversal = value
        m_blnIsDirty = True
        RaisePropertyChanged("TransactionReversal")
      End If
    End Set
  End Property

  Public Property TransactionReversalOf As Nullable(Of Guid)
    Get
      Return m_gTransactionReversalOf
    End Get
    Set(value As Nullable(Of Guid))
      If Not Object.Equals(m_gTransactionReversalOf, value) Then
        m_gTransactionReversalOf = value
        m_blnIsDirty = True
        RaisePropertyChanged("TransactionReversalOf")
      End If
    End Set
  End Property

  Public Property TransactionAmountRounded As Nullable(Of Decimal)
    Get
      Return m_decTransactionAmountRounded
    End Get
    Set(value As Nullable(Of Decimal))
      If Not Object.Equals(m_decTransactionAmountRounded, value) Then
        m_decTransactionAmountRounded = value
        m_blnIsDirty = True
        RaisePropertyChanged("TransactionAmountRounded")
      End If
    End Set
  End Property

  Public Property TransactionSurcharge As Nullable(Of Decimal)
    Get
      Return m_decTransactionSurcharge
    End Get
    Set(value As Nullable(Of Decimal))
      If Not Object.Equals(m_decTransactionSurcharge, value) Then
        m_decTransactionSurcharge = value
        m_blnIsDirty = True
        RaisePropertyChanged("TransactionSurcharge")
      End If
    End Set
  End Property

  Public Property TransactionGiftCardCode As String
    Get
      Return m_strTransactionGiftCardCode
    End Get
    Set(value As String)
      If Not Object.Equals(m_strTransactionGiftCardCode, value) Then
        m_strTransactionGiftCardCode = value
        m_blnIsDirty = True
        RaisePropertyChanged("TransactionGiftCardCode")
      End If
    End Set
  End Property
#End Region

#Region " Constructors"
  ''' <summary>
  ''' Only this constructor marks an object new. It assigns a fresh random Guid so the key is filled
  ''' before any property is set, and every other field keeps its default (0, Nothing or an empty
  ''' Nullable). Save inserts such an object even if no property was set, because the insert path
  ''' does not check the dirty flag.
  ''' </summary>
  Public Sub New()
    m_gTransactionGuid = Guid.NewGuid()

    m_blnIsNew = True
  End Sub

  ''' <summary>
  ''' Reads by fixed position 0 to 14, so the reader must return columns in the order of
  ''' CreateSelect's list and EscapedSelectFields. Positions 0 to 3 are assigned without a DBNull
  ''' check, so a NULL there fails the implicit conversion; the other positions map DBNull to
  ''' Nothing or an empty Nullable. The object comes out neither new nor dirty, and no events fire
  ''' because fields are set directly.
  ''' </summary>
  Protected Sub New(drReader As SqlDataReader)
    m_gTransactionGuid = drReader.Item(0)
    m_lngTransactionSaleID = drReader.Item(1)
    m_lngTransactionPaymentID = drReader.Item(2)
    m_decTransactionAmount = drReader.Item(3)
    m_decTransactionAmount2 = If(drReader.IsDBNull(4), New Nullable(Of Decimal)(), CDec(drReader.Item(4)))
    m_strTransactonReceipt = If(drReader.IsDBNull(5), Nothing, drReader.Item(5))
    m_strTransactionRef = If(drReader.IsDBNull(6), Nothing, drReader.Item(6))
    m_strTransactionAuthNo = If(drReader.IsDBNull(7), Nothing, drReader.Item(7))
    m_dTransactionTimestamp = If(drReader.IsDBNull(8), New Nullable(Of Date)(), CDate(drReader.Item(8)))
    m_blnTransactionReversed = If(drReader.IsDBNull(9), New Nullable(Of Boolean)(), CBool(drReader.Item(9)))
    m_blnTransactionReversal = If(drReader.IsDBNull(10), New Nullable(Of Boolean)(), CBool(drReader.Item(10)))
    m_gTransactionReversalOf = If(drReader.IsDBNull(11), New Nullable(Of Guid)(), CType(drReader.Item(11), Guid))
    m_decTransactionAmountRounded = If(drReader.IsDBNull(12), New Nullable(Of Decimal)(), CDec(drReader.Item(12)))
    m_decTransactionSurcharge = If(drReader.IsDBNull(13), New Nullable(Of Decimal)(), CDec(drReader.Item(13)))
    m_strTransactionGiftCardCode = If(drReader.IsDBNull(14), Nothing, drReader.Item(14))
  End Sub

  ''' <summary>
  ''' Serves result sets whose columns come in another order or hold only some of this table's
  ''' columns. An ordinal of -1 skips that field and leaves its default. One Ordinals instance can
  ''' serve every row of the same reader, since it holds only positions. The object comes out
  ''' neither new nor dirty, like the other reader constructor.
  ''' </summary>
  Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
    If oOrdinals.FieldTransactionGuid > -1 Then m_gTransactionGuid = drReader.Item(oOrdinals.FieldTransactionGuid)
    If oOrdinals.FieldTransactionSaleID > -1 Then m_lngTransactionSaleID = drReader.Item(oOrdinals.FieldTransactionSaleID)
    If oOrdinals.FieldTransactionPaymentID > -1 Then m_lngTransactionPaymentID = drReader.Item(oOrdinals.FieldTransactionPaymentID)
    If oOrdinals.FieldTransactionAmount > -1 Then m_decTransactionAmount = drReader.Item(oOrdinals.FieldTransactionAmount)
    If oOrdinals.FieldTransactionAmount2 > -1 Then m_decTransactionAmount2 = If(drReader.IsDBNull(oOrdinals.FieldTransactionAmount2), New Nullable(Of Decimal)(), CDec(drReader.Item(oOrdinals.FieldTransactionAmount2)))
    If oOrdinals.FieldTransactonReceipt > -1 Then m_strTransactonReceipt = If(drReader.IsDBNull(oOrdinals.FieldTransactonReceipt), Nothing, drReader.Item(oOrdinals.FieldTransactonReceipt))
    If oOrdinals.FieldTransactionRef > -1 Then m_strTransactionRef = If(drReader.IsDBNull(oOrdinals.FieldTransactionRef), Nothing, drReader.Item(oOrdinals.FieldTransactionRef))
    If oOrdinals.FieldTransactionAuthNo > -1 Then m_strTransactionAuthNo = If(drReader.IsDBNull(oOrdinals.FieldTransactionAuthNo), Nothing, drReader.Item(oOrdinals.FieldTransactionAuthNo))
    If oOrdinals.FieldTransactionTimestamp > -1 Then m_dTransactionTimestamp = If(drReader.IsDBNull(oOrdinals.FieldTransactionTimestamp), New Nullable(Of Date)(), CDate(drReader.Item(oOrdinals.FieldTransactionTimestamp)))
    If oOrdinals.FieldTransactionReversed > -1 Then m_blnTransactionReversed = If(drReader.IsDBNull(oOrdinals.FieldTransactionReversed), New Nullable(Of Boolean)(), CBool(drReader.Item(oOrdinals.FieldTransactionReversed)))
    If oOrdinals.FieldTransactionReversal > -1 Then m_blnTransactionReversal = If(drReader.IsDBNull(oOrdinals.FieldTransactionReversal), New Nullable(Of Boolean)(), CBool(drReader.Item(oOrdinals.FieldTransactionReversal)))
    If oOrdinals.FieldTransactionReversalOf > -1 Then m_gTransactionReversalOf = If(drReader.IsDBNull(oOrdinals.FieldTransactionReversalOf), New Nullable(Of Guid)(), CType(drReader.Item(oOrdinals.FieldTransactionReversalOf), Guid))
    If oOrdinals.FieldTransactionAmountRounded > -1 Then m_decTransactionAmountRounded = If(drReader.IsDBNull(oOrdinals.FieldTransactionAmountRounded), New Nullable(Of Decimal)(), CDec(drReader.Item(oOrdinals.FieldTransactionAmountRounded)))
    If oOrdinals.FieldTransactionSurcharge > -1 Then m_decTransactionSurcharge = If(drReader.IsDBNull(oOrdinals.FieldTransactionSurcharge), New Nullable(Of Decimal)(), CDec(drReader.Item(oOrdinals.FieldTransactionSurcharge)))
    If oOrdinals.FieldTransactionGiftCardCode > -1 Then m_strTransactionGiftCardCode = If(drReader.IsDBNull(oOrdinals.FieldTransactionGiftCardCode), Nothing, drReader.Item(oOrdinals.FieldTransactionGiftCardCode))
  End Sub
#End Region

#Region " Ordinals Class"
  ''' <summary>
  ''' Holds each field's column position within one reader's result set, or -1 where the column is
  ''' absent. It is used by the constructor that takes an Ordinals.
  ''' </summary>
  Public NotInheritable Class Ordinals
    Public FieldTransactionGuid As Integer
    Public FieldTransactionSaleID As Integer
    Public FieldTransactionPaymentID As Integer
    Public FieldTransactionAmount As Integer
    Public FieldTransactionAmount2 As Integer
    Public FieldTransactonReceipt As Integer
    Public FieldTransactionRef As Integer
    Public FieldTransactionAuthNo As Integer
    Public FieldTransactionTimestamp As Integer
    Public FieldTransactionReversed As Integer
    Public FieldTransactionReversal As Integer
    Public FieldTransactionReversalOf As Integer
    Public FieldTransactionAmountRounded As Integer
    Public FieldTransactionSurcharge As Integer
    Public FieldTransactionGiftCardCode As Integer

    ''' <summary>
    ''' Names match case-insensitively because both sides are lowered, and the optional prefix is
    ''' put in front of each expected name. For example, with prefix ppt_ and a reader whose columns
    ''' are PPT_TRANSACTIONGUID and Total, FieldTransactionGuid becomes 0 and every other field
    ''' becomes -1. Where two columns share a name, IndexOf keeps the first.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
      Dim astrNames As New List(Of String)

      For i As Integer = 0 To drReader.FieldCount - 1
        astrNames.Add(drReader.GetName(i).ToLower())
      Next

      ' If(strFieldPrefix, String.Empty) treats a Nothing prefix as no prefix.
      Me.FieldTransactionGuid = astrNames.IndexOf((If(strFieldPrefix, String.Empty) & "TransactionGuid").ToLower())
      Me.FieldTransactionSaleID = astrNames.IndexOf((If(strFieldPrefix, String.Empty) & "TransactionSaleID").ToLower())
      Me.FieldTransactionPaymentID = astrNames.IndexOf((If(strFieldPrefix, String.Empty) & "TransactionPaymentID").ToLower())
      Me.FieldTransactionAmount = astrNames.IndexOf((If(strFieldPrefix, String.Empty) & "TransactionAmount").ToLower())
      Me.FieldTransactionAmount2 = astrNames.IndexOf((If(strFieldPrefix, String.Empty) & "TransactionAmount2").ToLower())
      Me.FieldTransactonReceipt = astrNames.IndexOf((If(strFieldPrefix, String.Empty) & "TransactonReceipt").ToLower())
      Me.FieldTransactionRef = astrNames.IndexOf((If(strFieldPrefix, String.Empty) & "TransactionRef").ToLower())
      Me.FieldTransactionAuthNo = astrNames.IndexOf((If(strFieldPrefix, String.Empty) & "TransactionAuthNo").ToLower())
      Me.FieldTransactionTimestamp = astrNames.IndexOf((If(strFieldPrefix, String.Empty) & "TransactionTimestamp").ToLower())
      Me.FieldTransactionReversed = astrNames.IndexOf((If(strFieldPrefix, String.Empty) & "TransactionReversed").ToLower())
      Me.FieldTransactionReversal = astrNames.IndexOf((If(strFieldPrefix, String.Empty) & "TransactionReversal").ToLower())
      Me.FieldTransactionReversalOf = astrNames.IndexOf((If(strFieldPrefix, String.Empty) & "TransactionReversalOf").ToLower())
      Me.FieldTransactionAmountRounded = astrNames.IndexOf((If(strFieldPrefix, String.Empty) & "TransactionAmountRounded").ToLower())
      Me.FieldTransactionSurcharge = astrNames.IndexOf((If(strFieldPrefix, String.Empty) & "TransactionSurcharge").ToLower())
      Me.FieldTransactionGiftCardCode = astrNames.IndexOf((If(strFieldPrefix, String.Empty) & "TransactionGiftCardCode").ToLower())
    End Sub
  End Class
#End Region

#Region " Changes Structure"
  ''' <summary>
  ''' Counts returned by the bulk merge paths, with one count per OUTPUT row of the MERGE.
  ''' </summary>
  Public Structure Changes
    Public Total As Integer
    Public Inserted As Integer
    Public Updated As Integer
    Public Deleted As Integer

    ''' <summary>
    ''' Total is the sum of the three counts. For example, New Changes(2, 3, 0) gives Total 5, and a
    ''' default Changes has all four at 0.
    ''' </summary>
    Public Sub New(intInserted As Integer, intUpdated As Integer, intDeleted As Integer)
      Total = intInserted + intUpdated + intDeleted
      Inserted = intInserted
      Updated = intUpdated
      Deleted = intDeleted
    End Sub
  End Structure
#End Region

#Region " RaisePropertyChanged"
  ''' <summary>
  ''' Each setter calls this after storing the field, so handlers already see the new value through
  ''' the getter.
  ''' </summary>
  Protected Sub RaisePropertyChanged(strPropertyName As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
  End Sub
#End Region

#Region " Insert / Update / Delete"
  ''' <summary>
  ''' Fills parameters by index, so positions 0 to 14 must follow the Add order in CreateInsert.
  ''' Nullables without a value and strings that are Nothing are sent as DBNull.Value. CObj boxes
  ''' the value so both branches of If have type Object.
  ''' </summary>
  Protected Sub SetParamsInsert(scCommand As SqlCommand)
    scCommand.Parameters(0).Value = m_gTransactionGuid
    scCommand.Parameters(1).Value = m_lngTransactionSaleID
    scCommand.Parameters(2).Value = m_lngTransactionPaymentID
    scCommand.Parameters(3).Value = m_decTransactionAmount
    scCommand.Parameters(4).Value = If(Me.m_decTransactionAmount2.HasValue, CObj(m_decTransactionAmount2.GetValueOrDefault()), DBNull.Value)
    scCommand.Parameters(5).Value = If(m_strTransactonReceipt, DBNull.Value)
    scCommand.Parameters(6).Value = If(m_strTransactionRef, DBNull.Value)
    scCommand.Parameters(7).Value = If(m_strTransactionAuthNo, DBNull.Value)
    scCommand.Parameters(8).Value = If(Me.m_dTransactionTimestamp.HasValue, CObj(m_dTransactionTimestamp.GetValueOrDefault()), DBNull.Value)
    scCommand.Parameters(9).Value = If(Me.m_blnTransactionReversed.HasValue, CObj(m_blnTransactionReversed.GetValueOrDefault()), DBNull.Value)
    scCommand.Parameters(10).Value = If(Me.m_blnTransactionReversal.HasValue, CObj(m_blnTransactionReversal.GetValueOrDefault()), DBNull.Value)
    scCommand.Parameters(11).Value = If(Me.m_gTransactionReversalOf.HasValue, CObj(m_gTransactionReversalOf.GetValueOrDefault()), DBNull.Value)
    scCommand.Parameters(12).Value = If(Me.m_decTransactionAmountRounded.HasValue, CObj(m_decTransactionAmountRounded.GetValueOrDefault()), DBNull.Value)
    scCommand.Parameters(13).Value = If(Me.m_decTransactionSurcharge.HasValue, CObj(m_decTransactionSurcharge.GetValueOrDefault()), DBNull.Value)
    scCommand.Parameters(14).Value = If(m_strTransactionGiftCardCode, DBNull.Value)
  End Sub

  Protected Sub SetParamsUpdate(scCommand As SqlCommand)
    scCommand.Parameters(0).Value = m_gTransactionGuid
    scCommand.Parameters(1).Value = m_lngTransactionSaleID
    scCommand.Parameters(2).Value = m_lngTransactionPaymentID
    scCommand.Parameters(3).Value = m_decTransactionAmount
    scCommand.Parameters(4).Value = If(Me.m_decTransactionAmount2.HasValue, CObj(m_decTransactionAmount2.GetValueOrDefault()), DBNull.Value)
    scCommand.Parameters(5).Value = If(m_strTransactonReceipt, DBNull.Value)
    scCommand.Parameters(6).Value = If(m_strTransactionRef, DBNull.Value)
    scCommand.Parameters(7).Value = If(m_strTransactionAuthNo, DBNull.Value)
    scCommand.Parameters(8).Value = If(Me.m_dTransactionTimestamp.HasValue, CObj(m_dTransactionTimestamp.GetValueOrDefault()), DBNull.Value)
    scCommand.Parameters(9).Value = If(Me.m_blnTransactionReversed.HasValue, CObj(m_blnTransactionReversed.GetValueOrDefault()), DBNull.Value)
    scCommand.Parameters(10).Value = If(Me.m_blnTransactionReversal.HasValue, CObj(m_blnTransactionReversal.GetValueOrDefault()), DBNull.Value)
    scCommand.Parameters(11).Value = If(Me.m_gTransactionReversalOf.HasValue, CObj(m_gTransactionReversalOf.GetValueOrDefault()), DBNull.Value)
    scCommand.Parameters(12).Value = If(Me.m_decTransactionAmountRounded.HasValue, CObj(m_decTransactionAmountRounded.GetValueOrDefault()), DBNull.Value)
    scCommand.Parameters(13).Value = If(Me.m_decTransactionSurcharge.HasValue, CObj(m_decTransactionSurcharge.GetValueOrDefault()), DBNull.Value)
    scCommand.Parameters(14).Value = If(m_strTransactionGiftCardCode, DBNull.Value)
  End Sub

  ''' <summary>
  ''' The delete command has a single parameter, so only the key is set.
  ''' </summary>
  Protected Sub SetParamsDelete(scCommand As SqlCommand)
    scCommand.Parameters(0).Value = m_gTransactionGuid
  End Sub
#End Region

#Region " Bulk Actions"
  ''' <summary>
  ''' Writes into a row of CreateBulkMergeTable by column index, so the indexes must follow that
  ''' table's column order. Index 15 carries the dirty flag into __MODIFIED__, which the MERGE
  ''' update branch checks. A new but never edited record sends False: a matching Guid in the table
  ''' leaves that row unchanged, while an unmatched record is still inserted.
  ''' </summary>
  Protected Sub SetRowMerge(drRow As DataRow)
    drRow(0) = m_gTransactionGuid
    drRow(1) = m_lngTransactionSaleID
    drRow(2) = m_lngTransactionPaymentID
    drRow(3) = m_decTransactionAmount
    drRow(4) = If(Me.m_decTransactionAmount2.HasValue, CObj(m_decTransactionAmount2.GetValueOrDefault()), DBNull.Value)
    drRow(5) = If(m_strTransactonReceipt, DBNull.Value)
    drRow(6) = If(m_strTransactionRef, DBNull.Value)
    drRow(7) = If(m_strTransactionAuthNo, DBNull.Value)
    drRow(8) = If(Me.m_dTransactionTimestamp.HasValue, CObj(m_dTransactionTimestamp.GetValueOrDefault()), DBNull.Value)
    drRow(9) = If(Me.m_blnTransactionReversed.HasValue, CObj(m_blnTransactionReversed.GetValueOrDefault()), DBNull.Value)
    drRow(10) = If(Me.m_blnTransactionReversal.HasValue, CObj(m_blnTransactionReversal.GetValueOrDefault()), DBNull.Value)
    drRow(11) = If(Me.m_gTransactionReversalOf.HasValue, CObj(m_gTransactionReversalOf.GetValueOrDefault()), DBNull.Value)
    drRow(12) = If(Me.m_decTransactionAmountRounded.HasValue, CObj(m_decTransactionAmountRounded.GetValueOrDefault()), DBNull.Value)
    drRow(13) = If(Me.m_decTransactionSurcharge.HasValue, CObj(m_decTransactionSurcharge.GetValueOrDefault()), DBNull.Value)
    drRow(14) = If(m_strTransactionGiftCardCode, DBNull.Value)
    drRow(15) = m_blnIsDirty
  End Sub

  ''' <summary>
  ''' Only the key is staged for bulk deletion.
  ''' </summary>
  Protected Sub SetRowDelete(drRow As DataRow)
    drRow(0) = m_gTransactionGuid
  End Sub
#End Region

#Region " Static Methods"

#Region " Loading"
  ''' <summary>
  ''' Counts every row with no filter. LoadFromScalar returns an Object, which is converted to Int32
  ''' on return.
  ''' </summary>
  Public Shared Function GetCount(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Int32
    Using cmdSelect As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
      Return LoadFromScalar(cmdSelect)
    End Using
  End Function

  ''' <summary>
  ''' No ORDER BY is added, so the list follows whatever order the server returns rows.
  ''' </summary>
  Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosPaymentsTransaction)
    Using cmdSelect As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
      Return LoadFromCommandList(cmdSelect)
    End Using
  End Function

  ''' <summary>
  ''' Returns Nothing when no row has the given Guid. If several rows matched, only the first one
  ''' read would be used.
  ''' </summary>
  Public Shared Function LoadByID(gTransactionGuid As Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsPosPaymentsTransaction
    Using cmdSelect As SqlCommand = CreateSelect({"[TransactionGuid] = @TransactionGuid"}, {CreateParam("@TransactionGuid", SqlDbType.UniqueIdentifier, gTransactionGuid)}, Nothing, scConnection, stTransaction)
      Return LoadFromCommand(cmdSelect)
    End Using
  End Function
#End Region

#Region " Save / Delete"
  ''' <summary>
  ''' The new flag wins over the dirty flag, so a new object is always inserted; an existing object
  ''' is updated only when dirty, and otherwise no command runs. Flags are cleared only after
  ''' ExecuteNonQuery returns, so if it throws they stay set and a retry takes the same path. The
  ''' UPDATE targets the row whose Guid equals the current m_gTransactionGuid.
  ''' </summary>
  Public Sub Save(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
    If m_blnIsNew Then
      Using cmdInsert As SqlCommand = CreateInsert(scConnection, stTransaction)
        SetParamsInsert(cmdInsert)
        cmdInsert.ExecuteNonQuery()
        m_blnIsNew = False
        m_blnIsDirty = False
      End Using
    ElseIf m_blnIsDirty Then
      Using cmdUpdate As SqlCommand = CreateUpdate(scConnection, stTransaction)
        SetParamsUpdate(cmdUpdate)
        cmdUpdate.ExecuteNonQuery()
        m_blnIsNew = False
        m_blnIsDirty = False
      End Using
    End If
  End Sub

  ''' <summary>
  ''' Nothing runs for an object that was never saved. The flags are not touched afterwards, so the
  ''' object still counts as existing.
  ''' </summary>
  Public Sub Delete(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
    If Not m_blnIsNew Then
      Using cmdDelete As SqlCommand = CreateDelete(scConnection, stTransaction)
        SetParamsDelete(cmdDelete)
        cmdDelete.ExecuteNonQuery()
      End Using
    End If
  End Sub

  ''' <summary>
  ''' Only new or dirty records are staged, and the merge then inserts or updates but never deletes.
  ''' With three records, one new, one edited and one untouched, two rows go to #Source and the
  ''' result is normally Changes(1, 1, 0). An empty list still creates and drops the temp table and
  ''' returns all zeros.
  ''' </summary>
  Public Shared Function Save(lstRecords As List(Of DbPcsPosPaymentsTransaction), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
    Dim lstModified As New LinkedList(Of DbPcsPosPaymentsTransaction)

    For Each lstRecord In lstRecords
      If lstRecord.m_blnIsNew OrElse lstRecord.m_blnIsDirty Then
        lstModified.AddLast(lstRecord)
      End If
    Next

    Return BulkMerge(lstModified.ToArray(), True, True, False, scConnection, stTransaction)
  End Function

  ''' <summary>
  ''' Sends every record, changed or not, with insert, update and delete all enabled and no
  ''' partition fields. The MERGE therefore deletes each table row whose Guid is absent from the
  ''' list, and an empty list removes every row of the table. Unmodified records still match but are
  ''' left as they are, since the update branch needs __MODIFIED__ = 1.
  ''' </summary>
  Public Shared Function Sync(lstRecords As List(Of DbPcsPosPaymentsTransaction), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
    Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
  End Function

  ''' <summary>
  ''' Deletes by Guid whatever the records' flags are. It returns the server's count of deleted
  ''' rows, which is lower than the list length when some Guids are not in the table.
  ''' </summary>
  Public Shared Function Delete(lstRecords As List(Of DbPcsPosPaymentsTransaction), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Int32
    Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
  End Function
#End Region

#Region " Support"
  ''' <summary>
  ''' The steps run in a required order: the temp table must exist before the upload, the MERGE
  ''' reads from it, and the records are marked saved only after everything succeeds.
  ''' CreateMergeSourceTempTable runs outside the Try, so if it fails nothing is dropped and its
  ''' exception goes straight to the caller.
  ''' </summary>
  Protected Shared Function BulkMerge(atRecords() As DbPcsPosPaymentsTransaction, blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
    Dim ltReturn As Changes
    Dim exError As Exception = Nothing

    CreateMergeSourceTempTable(scConnection, stTransaction)

    Try
      ' Upload records to be merged
      UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

      Using cmdMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
        ltReturn = ProcessMerge(atRecords, cmdMerge, scConnection, stTransaction)
      End Using
    Catch ex As Exception
      ' The exception is held instead of rethrown at once, so that the Finally block can decide
      ' about the drop first.
      exError = ex
    Finally
      ' On success the table is always dropped, but on failure only when no caller transaction was
      ' given. After an error inside a transaction, the table stays on the connection, and a later
      ' CREATE TABLE [#Source] on that connection fails while it remains.
      If exError Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
    End Try

    If exError IsNot Nothing Then Throw exError

    ' Mark each of the records as not new.
    For Each drRecord In atRecords
      ' Every staged record is marked not new and clean, including ones the MERGE left unchanged.
      ' This loop runs only when no error was caught.
      drRecord.m_blnIsNew = False
      drRecord.m_blnIsDirty = False
    Next

    Return ltReturn
  End Function

  ''' <summary>
  ''' Uses the same staging pattern as BulkMerge, but #Source holds only Guids and a joined DELETE
  ''' follows. The result is ExecuteNonQuery's row count for that DELETE, and the records' flags are
  ''' not changed.
  ''' </summary>
  Protected Shared Function BulkDelete(atRecords() As DbPcsPosPaymentsTransaction, scConnection As SqlConnection, stTransaction As SqlTransaction) As Int32
    Dim drRecord As DataRow
    Dim intRecordsAffected As Int32
    Dim exError As Exception = Nothing

    CreateDeleteSourceTempTable(scConnection, stTransaction)

    Try
      Using dtSource As DataTable = CreateBulkDeleteTable()
        For Each lstRecord In atRecords
          drRecord = dtSource.NewRow()
          lstRecord.SetRowDelete(drRecord)
          dtSource.Rows.Add(drRecord)
        Next

        ' Column mappings are made by name, so the DataTable's column order need not match the
        ' temp table's. Passing the caller's transaction puts the copy inside it.
        Using bcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
          bcCopy.DestinationTableName = "#Source"
          For Each dcColumn As DataColumn In dtSource.Columns
            bcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
          Next
          bcCopy.WriteToServer(dtSource)
        End Using
      End Using

      Using cmdDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
        intRecordsAffected = cmdDelete.ExecuteNonQuery()
      End Using
    Catch ex As Exception
      exError = ex
    Finally
      If exError Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
    End Try

    If exError IsNot Nothing Then Throw exError

    Return intRecordsAffected
  End Function

  Protected Shared Function ProcessMerge(atRecords() As DbPcsPosPaymentsTransaction, scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
    Dim intInserted As Integer
    Dim intUpdated As Integer
    Dim intDeleted As Integer

    Using drReader As SqlDataReader = scMerge.ExecuteReader()
      Try
        Do While drReader.Read()
          Select Case CStr(drReader(0)).ToLowerInvariant()
            Case "insert" : intInserted = intInserted + 1
            Case "update" : intUpdated = intUpdated + 1
            Case "delete" : intDeleted = intDeleted + 1
          End Select
        Loop
      Finally
        drReader.Close()
      End Try
    End Using

    Return New Changes(intInserted, intUpdated, intDeleted)
  End Function

  ''' <summary>
  ''' Builds an in-memory table of all records in CreateBulkMergeTable's layout and bulk-copies it
  ''' into #Source. __RecordIndex__ has no DataTable column, so the server fills it from its
  ''' IDENTITY(0, 1) definition.
  ''' </summary>
  Protected Shared Sub UploadMergeRecordsToTemp(atRecords() As DbPcsPosPaymentsTransaction, scConnection As SqlConnection, stTransaction As SqlTransaction)
    Dim drRecord As DataRow

    ' Create a table to store the records.
    Using dtSource As DataTable = CreateBulkMergeTable()
      ' Populate the table
      For Each lstRecord In atRecords
        drRecord = dtSource.NewRow()
        lstRecord.SetRowMerge(drRecord)
        dtSource.Rows.Add(drRecord)
      Next

      ' Upload the records to the temp table
      Using bcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
        bcCopy.DestinationTableName = "#Source"
        For Each dcColumn As DataColumn In dtSource.Columns
          bcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
        Next
        bcCopy.WriteToServer(dtSource)
      End Using
    End Using
  End Sub

  ''' <summary>
  ''' Creates the session temp table that the MERGE reads, which only this connection can see. The
  ''' column names must stay equal to CreateBulkMergeTable's for the by-name mappings. __MODIFIED__
  ''' is NOT NULL, so each staged row must carry that flag, and SetRowMerge always sets it.
  ''' </summary>
  Protected Shared Sub CreateMergeSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
    Const QUERY As String = "CREATE TABLE [#Source] ([TransactionGuid] UNIQUEIDENTIFIER, [TransactionSaleID] BIGINT, [TransactionPaymentID] BIGINT, [TransactionAmount] DECIMAL(29,9), [TransactionAmount2] DECIMAL(29,9), [TransactonReceipt] TEXT, [TransactionRef] VARCHAR(MAX), [TransactionAuthNo] VARCHAR(MAX), [TransactionTimestamp] DATETIME, [TransactionReversed] BIT, [TransactionReversal] BIT, [TransactionReversalOf] UNIQUEIDENTIFIER, [TransactionAmountRounded] DECIMAL(29,9), [TransactionSurcharge] DECIMAL(29,9), [TransactionGiftCardCode] VARCHAR(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

    Using cmdExec As New SqlCommand(QUERY, scConnection, stTransaction)
      cmdExec.CommandTimeout = SQLTIMEOUT
      cmdExec.ExecuteNonQuery()
    End Using
  End Sub

  ''' <summary>
  ''' Staging table for bulk deletes, holding only the key column to match CreateBulkDeleteTable.
  ''' </summary>
  Protected Shared Sub CreateDeleteSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
    Const QUERY As String = "CREATE TABLE [#Source] ([TransactionGuid] UNIQUEIDENTIFIER)"

    Using cmdExec As New SqlCommand(QUERY, scConnection, stTransaction)
      cmdExec.CommandTimeout = SQLTIMEOUT
      cmdExec.ExecuteNonQuery()
    End Using
  End Sub

  ''' <summary>
  ''' Both the merge and delete paths use this, since they share the temp table name.
  ''' </summary>
  Protected Shared Sub DropSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
    Const QUERY As String = "DROP TABLE [#Source]"

    Using cmdExec As New SqlCommand(QUERY, scConnection, stTransaction)
      cmdExec.CommandTimeout = SQLTIMEOUT
      cmdExec.ExecuteNonQuery()
    End Using
  End Sub

  ''' <summary>
  ''' Column order here fixes the indexes SetRowMerge writes to, and the names must match the
  ''' #Source columns. Each typed column also accepts DBNull.Value for empty values.
  ''' </summary>
  Protected Shared Function CreateBulkMergeTable() As DataTable
    Dim dtReturn As New DataTable("PosPaymentsTransaction")
    dtReturn.Columns.Add("TransactionGuid", GetType(Guid))
    dtReturn.Columns.Add("TransactionSaleID", GetType(Long))
    dtReturn.Columns.Add("TransactionPaymentID", GetType(Long))
    dtReturn.Columns.Add("TransactionAmount", GetType(Decimal))
    dtReturn.Columns.Add("TransactionAmount2", GetType(Decimal))
    dtReturn.Columns.Add("TransactonReceipt", GetType(String))
    dtReturn.Columns.Add("TransactionRef", GetType(String))
    dtReturn.Columns.Add("TransactionAuthNo", GetType(String))
    dtReturn.Columns.Add("TransactionTimestamp", GetType(DateTime))
    dtReturn.Columns.Add("TransactionReversed", GetType(Boolean))
    dtReturn.Columns.Add("TransactionReversal", GetType(Boolean))
    dtReturn.Columns.Add("TransactionReversalOf", GetType(Guid))
    dtReturn.Columns.Add("TransactionAmountRounded", GetType(Decimal))
    dtReturn.Columns.Add("TransactionSurcharge", GetType(Decimal))
    dtReturn.Columns.Add("TransactionGiftCardCode", GetType(String))
    dtReturn.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
    Return dtReturn
  End Function

  ''' <summary>
  ''' A single Guid column, matching CreateDeleteSourceTempTable.
  ''' </summary>
  Protected Shared Function CreateBulkDeleteTable() As DataTable
    Dim dtReturn As New DataTable("PosPaymentsTransaction")
    dtReturn.Columns.Add("TransactionGuid", GetType(Guid))
    Return dtReturn
  End Function

  ''' <summary>
  ''' Returns the first column of the first row, or Nothing when the result has no rows.
  ''' </summary>
  Protected Shared Function LoadFromScalar(scCommand As SqlCommand) As Object
    Return scCommand.ExecuteScalar()
  End Function

  ''' <summary>
  ''' Reads at most one row with the positional constructor and returns Nothing when the reader is
  ''' empty. The reader is closed in Finally even if the constructor throws.
  ''' </summary>
  Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsPosPaymentsTransaction
    Dim oReturn As DbPcsPosPaymentsTransaction = Nothing

    Using drReader As SqlDataReader = scCommand.ExecuteReader()
      Try
        If drReader.Read() Then
          oReturn = New DbPcsPosPaymentsTransaction(drReader)
        End If
      Finally
        drReader.Close()
      End Try
    End Using

    Return oReturn
  End Function

  ''' <summary>
  ''' Builds one object per row with the positional constructor, so the command's columns must
  ''' follow CreateSelect's order. An empty result gives an empty list, not Nothing.
  ''' </summary>
  Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsPosPaymentsTransaction)
    Dim lstReturn As New List(Of DbPcsPosPaymentsTransaction)

    Using drReader As SqlDataReader = scCommand.ExecuteReader()
      Try
        Do While drReader.Read()
          lstReturn.Add(New DbPcsPosPaymentsTransaction(drReader))
        Loop
      Finally
        drReader.Close()
      End Try
    End Using

    Return lstReturn
  End Function

  ''' <summary>
  ''' The SQL type is set explicitly rather than inferred from the value.
  ''' </summary>
  Protected Shared Function CreateParam(strName As String, sdtType As SqlDbType, objValue As Object) As SqlParameter
    Return New SqlParameter(strName, sdtType) With {.Value = objValue}
  End Function

  ''' <summary>
  ''' Each Where entry is raw SQL text wrapped in parentheses and joined with AND, so an OR inside
  ''' one entry stays within its group. For example, A = 1 and B = 2 OR C = 3 become WHERE (A = 1)
  ''' AND (B = 2 OR C = 3) on separate lines. Values come through aspParams, which are attached to
  ''' the command as given.
  ''' </summary>
  Protected Shared Function CreateCount(astrWhere() As String, aspParams() As SqlParameter, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
    Dim strCommand As String = "SELECT COUNT(*)
FROM [PosPaymentsTransaction]"

    If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
      strCommand = strCommand & vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
    End If

    Dim cmdSelect As New SqlCommand(strCommand, scConnection, stTransaction)
    cmdSelect.CommandTimeout = SQLTIMEOUT

    If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
      cmdSelect.Parameters.AddRange(aspParams)
    End If

    Return cmdSelect
  End Function

  ''' <summary>
  ''' Overload with no row limit.
  ''' </summary>
  Protected Shared Function CreateSelect(astrWhere() As String, aspParams() As SqlParameter, astrSort() As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
    Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
  End Function

  ''' <summary>
  ''' A negative limit means no TOP clause; 0 or more adds TOP (n), so a limit of 0 returns no rows.
  ''' The column list order is what the positional constructor relies on. Where entries combine as
  ''' in CreateCount, and sort entries are joined with commas into ORDER BY as raw text.
  ''' </summary>
  Protected Shared Function CreateSelect(astrWhere() As String, aspParams() As SqlParameter, astrSort() As String, intLimit As Integer, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
    Dim strCommand As String

    If intLimit < 0 Then
      strCommand = "SELECT "
    Else
      strCommand = "SELECT TOP (" & intLimit & ") "
    End If

    strCommand = strCommand &
"[TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded], [TransactionSurcharge], [TransactionGiftCardCode]
FROM [PosPaymentsTransaction]"

    If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
      strCommand = strCommand & vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
    End If

    If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then
      strCommand = strCommand & vbNewLine & "ORDER BY " & String.Join(", ", astrSort)
    End If

    Dim cmdSelect As New SqlCommand(strCommand, scConnection, stTransaction)
    cmdSelect.CommandTimeout = SQLTIMEOUT

    If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
      cmdSelect.Parameters.AddRange(aspParams)
    End If

    Return cmdSelect
  End Function

  ''' <summary>
  ''' The Add order here fixes the indexes SetParamsInsert fills, while the SQL binds the parameters
  ''' by name. The parameter types follow the staging table's column types, for example Text for
  ''' TransactonReceipt and VarChar for the reference fields.
  ''' </summary>
  Protected Shared Function CreateInsert(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
    Const QUERY As String =
"INSERT INTO [PosPaymentsTransaction] ([TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded], [TransactionSurcharge], [TransactionGiftCardCode])
VALUES (@TransactionGuid, @TransactionSaleID, @TransactionPaymentID, @TransactionAmount, @TransactionAmount2, @TransactonReceipt, @TransactionRef, @TransactionAuthNo, @TransactionTimestamp, @TransactionReversed, @TransactionReversal, @TransactionReversalOf, @TransactionAmountRounded, @TransactionSurcharge, @TransactionGiftCardCode)"

    Dim cmdInsert As New SqlCommand(QUERY, scConnection, stTransaction) With {
      .CommandTimeout = SQLTIMEOUT
    }
    cmdInsert.Parameters.Add("@TransactionGuid", SqlDbType.UniqueIdentifier)
    cmdInsert.Parameters.Add("@TransactionSaleID", SqlDbType.BigInt)
    cmdInsert.Parameters.Add("@TransactionPaymentID", SqlDbType.BigInt)
    cmdInsert.Parameters.Add("@TransactionAmount", SqlDbType.Decimal)
    cmdInsert.Parameters.Add("@TransactionAmount2", SqlDbType.Decimal)
    cmdInsert.Parameters.Add("@TransactonReceipt", SqlDbType.Text)
    cmdInsert.Parameters.Add("@TransactionRef", SqlDbType.VarChar)
    cmdInsert.Parameters.Add("@TransactionAuthNo", SqlDbType.VarChar)
    cmdInsert.Parameters.Add("@TransactionTimestamp", SqlDbType.DateTime)
    cmdInsert.Parameters.Add("@TransactionReversed", SqlDbType.Bit)
    cmdInsert.Parameters.Add("@TransactionReversal", SqlDbType.Bit)
    cmdInsert.Parameters.Add("@TransactionReversalOf", SqlDbType.UniqueIdentifier)
    cmdInsert.Parameters.Add("@TransactionAmountRounded", SqlDbType.Decimal)
    cmdInsert.Parameters.Add("@TransactionSurcharge", SqlDbType.Decimal)
    cmdInsert.Parameters.Add("@TransactionGiftCardCode", SqlDbType.VarChar)
    Return cmdInsert
  End Function

  ''' <summary>
  ''' Every column except the key is overwritten from the object's fields, so the whole row is
  ''' rewritten even when only one property changed.
  ''' </summary>
  Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
    Const QUERY As String =
"UPDATE [PosPaymentsTransaction]
SET [TransactionSaleID] = @TransactionSaleID, [TransactionPaymentID] = @TransactionPaymentID, [TransactionAmount] = @TransactionAmount, [TransactionAmount2] = @TransactionAmount2, [TransactonReceipt] = @TransactonReceipt, [TransactionRef] = @TransactionRef, [TransactionAuthNo] = @TransactionAuthNo, [TransactionTimestamp] = @TransactionTimestamp, [TransactionReversed] = @TransactionReversed, [TransactionReversal] = @TransactionReversal, [TransactionReversalOf] = @TransactionReversalOf, [TransactionAmountRounded] = @TransactionAmountRounded, [TransactionSurcharge] = @TransactionSurcharge, [TransactionGiftCardCode] = @TransactionGiftCardCode
WHERE ([TransactionGuid] = @TransactionGuid)"

    Dim cmdUpdate As New SqlCommand(QUERY, scConnection, stTransaction) With {
      .CommandTimeout = SQLTIMEOUT
    }
    cmdUpdate.Parameters.Add("@TransactionGuid", SqlDbType.UniqueIdentifier)
    cmdUpdate.Parameters.Add("@TransactionSaleID", SqlDbType.BigInt)
    cmdUpdate.Parameters.Add("@TransactionPaymentID", SqlDbType.BigInt)
    cmdUpdate.Parameters.Add("@TransactionAmount", SqlDbType.Decimal)
    cmdUpdate.Parameters.Add("@TransactionAmount2", SqlDbType.Decimal)
    cmdUpdate.Parameters.Add("@TransactonReceipt", SqlDbType.Text)
    cmdUpdate.Parameters.Add("@TransactionRef", SqlDbType.VarChar)
    cmdUpdate.Parameters.Add("@TransactionAuthNo", SqlDbType.VarChar)
    cmdUpdate.Parameters.Add("@TransactionTimestamp", SqlDbType.DateTime)
    cmdUpdate.Parameters.Add("@TransactionReversed", SqlDbType.Bit)
    cmdUpdate.Parameters.Add("@TransactionReversal", SqlDbType.Bit)
    cmdUpdate.Parameters.Add("@TransactionReversalOf", SqlDbType.UniqueIdentifier)
    cmdUpdate.Parameters.Add("@TransactionAmountRounded", SqlDbType.Decimal)
    cmdUpdate.Parameters.Add("@TransactionSurcharge", SqlDbType.Decimal)
    cmdUpdate.Parameters.Add("@TransactionGiftCardCode", SqlDbType.VarChar)
    Return cmdUpdate
  End Function

  ''' <summary>
  ''' Removes at most the rows with the given Guid. Callers of Delete do not receive the
  ''' affected-row count.
  ''' </summary>
  Protected Shared Function CreateDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
    Const QUERY As String =
"DELETE FROM [PosPaymentsTransaction]
WHERE [TransactionGuid] = @TransactionGuid"

    Dim cmdDelete As New SqlCommand(QUERY, scConnection, stTransaction) With {
      .CommandTimeout = SQLTIMEOUT
    }
    cmdDelete.Parameters.Add("@TransactionGuid", SqlDbType.UniqueIdentifier)
    Return cmdDelete
  End Function

  ''' <summary>
  ''' Assembles one batch: a table variable for the OUTPUT rows, the MERGE of #Source into the
  ''' table, and a final SELECT of those rows for ProcessMerge. The ON clause matches equal Guids
  ''' and also pairs a NULL Guid with a NULL Guid. Each WHEN branch is included only when its flag
  ''' is set.
  ''' </summary>
  Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, astrPartitionFields() As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
    Dim strCommand As String =
"DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);
MERGE INTO [PosPaymentsTransaction] AS d
USING [#Source] AS s
ON (((d.[TransactionGuid] IS NOT NULL AND s.[TransactionGuid] IS NOT NULL AND d.[TransactionGuid] = s.[TransactionGuid]) OR (d.[TransactionGuid] IS NULL AND s.[TransactionGuid] IS NULL)))
"

    ' Optional partition fields extend the match condition with d.field = s.field pairs, escaped
    ' by EscapeSqlName. Both callers in this class pass Nothing.
    If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
      strCommand = strCommand & "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray()) & ")
"
    End If

    ' If inserting is enabled, define the insert behvaiour.
    If blnInsert Then
      ' Unmatched source rows are inserted whatever their __MODIFIED__ flag is.
      strCommand = strCommand &
"WHEN NOT MATCHED BY TARGET
    THEN INSERT ([TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded], [TransactionSurcharge], [TransactionGiftCardCode])
    VALUES (s.[TransactionGuid], s.[TransactionSaleID], s.[TransactionPaymentID], s.[TransactionAmount], s.[TransactionAmount2], s.[TransactonReceipt], s.[TransactionRef], s.[TransactionAuthNo], s.[TransactionTimestamp], s.[TransactionReversed], s.[TransactionReversal], s.[TransactionReversalOf], s.[TransactionAmountRounded], s.[TransactionSurcharge], s.[TransactionGiftCardCode])
"
    End If

    ' If deleting is enabled, define the delete behaviour.
    If blnDelete Then
      ' With partition fields, deletion is limited to target rows whose field equals a parameter
      ' named @ followed by the raw field name. This method adds no parameters, so a caller using
      ' partitions must add them to the returned command. Without partition fields, every target
      ' row missing from #Source is deleted.
      If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
        strCommand = strCommand &
"WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray()) & ")
"
      Else
        strCommand = strCommand &
"WHEN NOT MATCHED BY SOURCE
"
      End If

      strCommand = strCommand &
"    THEN DELETE
"
    End If

    If blnUpdate Then
      ' Matched rows are updated only when the staged flag is 1. Unmodified records sent by Sync
      ' therefore keep their target row as it is and produce no OUTPUT row.
      strCommand = strCommand & "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1
"
      strCommand = strCommand & "    THEN UPDATE SET d.[TransactionSaleID] = s.[TransactionSaleID], d.[TransactionPaymentID] = s.[TransactionPaymentID], d.[TransactionAmount] = s.[TransactionAmount], d.[TransactionAmount2] = s.[TransactionAmount2], d.[TransactonReceipt] = s.[TransactonReceipt], d.[TransactionRef] = s.[TransactionRef], d.[TransactionAuthNo] = s.[TransactionAuthNo], d.[TransactionTimestamp] = s.[TransactionTimestamp], d.[TransactionReversed] = s.[TransactionReversed], d.[TransactionReversal] = s.[TransactionReversal], d.[TransactionReversalOf] = s.[TransactionReversalOf], d.[TransactionAmountRounded] = s.[TransactionAmountRounded], d.[TransactionSurcharge] = s.[TransactionSurcharge], d.[TransactionGiftCardCode] = s.[TransactionGiftCardCode]
"
    End If

    ' $action gives INSERT, UPDATE or DELETE for each affected row. A deleted row has no source
    ' row, so its record index is NULL.
    strCommand = strCommand & "OUTPUT $action, s.[__RecordIndex__] INTO @Output;
"

    strCommand = strCommand & "SELECT * FROM @Output"

    Return New SqlCommand(strCommand, scConnection, stTransaction) With {
      .CommandTimeout = SQLTIMEOUT
    }
  End Function

  ''' <summary>
  ''' Joins on the same Guid-or-both-NULL rule as the MERGE, so a NULL Guid staged here deletes rows
  ''' whose Guid is NULL.
  ''' </summary>
  Protected Shared Function CreateBulkDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
    Dim strCommand As String =
"DELETE d
FROM [PosPaymentsTransaction] d
INNER JOIN [#Source] s ON (((d.[TransactionGuid] IS NOT NULL AND s.[TransactionGuid] IS NOT NULL AND d.[TransactionGuid] = s.[TransactionGuid]) OR (d.[TransactionGuid] IS NULL AND s.[TransactionGuid] IS NULL)))"

    Return New SqlCommand(strCommand, scConnection, stTransaction) With {
      .CommandTimeout = SQLTIMEOUT
    }
  End Function

  ''' <summary>
  ''' Wraps a name in square brackets and doubles any closing bracket inside it, so a]b becomes
  ''' [a]]b].
  ''' </summary>
  Protected Shared Function EscapeSqlName(strName As String) As String
    Return "[" & strName.Replace("]", "]]") & "]"
  End Function
#End Region

#Region " Async Timeout Fix"

#Region " Loading"
  ''' <summary>
  ''' Same command as GetCount. The Await sits inside the Using, so the command is disposed only
  ''' after the scalar result arrives.
  ''' </summary>
  Public Shared Async Function GetCountAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Int32)
    Using cmdSelect As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
      Return Await LoadFromScalarAsync(cmdSelect)
    End Using
  End Function

  ''' <summary>
  ''' Task-returning form of LoadAll, with the same unordered result.
  ''' </summary>
  Public Shared Async Function LoadAllAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosPaymentsTransaction))
    Using cmdSelect As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
      Return Await LoadFromCommandListAsync(cmdSelect)
    End Using
  End Function

  ''' <summary>
  ''' Returns Nothing when no row has the Guid, like LoadByID.
  ''' </summary>
  Public Shared Async Function LoadByIDAsync(gTransactionGuid As Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsPosPaymentsTransaction)
    Using cmdSelect As SqlCommand = CreateSelect({"[TransactionGuid] = @TransactionGuid"}, {CreateParam("@TransactionGuid", SqlDbType.UniqueIdentifier, gTransactionGuid)}, Nothing, scConnection, stTransaction)
      Return Await LoadFromCommandAsync(cmdSelect)
    End Using
  End Function
#End Region

#Region " Save / Delete"
  ''' <summary>
  ''' Makes the same insert-or-update decision as Save. Flags change only after the awaited command
  ''' completes, so a failed await leaves them set.
  ''' </summary>
  Public Async Function SaveAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task
    If m_blnIsNew Then
      Using cmdInsert As SqlCommand = CreateInsert(scConnection, stTransaction)
        SetParamsInsert(cmdInsert)
        Await cmdInsert.ExecuteNonQueryAsync()
        m_blnIsNew = False
        m_blnIsDirty = False
      End Using
    ElseIf m_blnIsDirty Then
      Using cmdUpdate As SqlCommand = CreateUpdate(scConnection, stTransaction)
        SetParamsUpdate(cmdUpdate)
        Await cmdUpdate.ExecuteNonQueryAsync()
        m_blnIsNew = False
        m_blnIsDirty = False
      End Using
    End If
  End Function

  ''' <summary>
  ''' Skipped for unsaved objects, and flags are left as they are, as in Delete.
  ''' </summary>
  Public Async Function DeleteAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task
    If Not m_blnIsNew Then
      Using cmdDelete As SqlCommand = CreateDelete(scConnection, stTransaction)
        SetParamsDelete(cmdDelete)
        Await cmdDelete.ExecuteNonQueryAsync()
      End Using
    End If
  End Function

  ''' <summary>
  ''' Filters the same way as the synchronous Save: only new or dirty records are staged, and
  ''' nothing is deleted.
  ''' </summary>
  Public Shared Async Function SaveAsync(lstRecords As List(Of DbPcsPosPaymentsTransaction), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
    Dim lstModified As New LinkedList(Of DbPcsPosPaymentsTransaction)

    For Each lstRecord In lstRecords
      If lstRecord.m_blnIsNew OrElse lstRecord.m_blnIsDirty Then
        lstModified.AddLast(lstRecord)
      End If
    Next

    Return Await BulkMergeAsync(lstModified.ToArray(), True, True, False, scConnection, stTransaction)
  End Function

  ''' <summary>
  ''' As with Sync, every table row whose Guid is absent from the list is deleted.
  ''' </summary>
  Public Shared Async Function SyncAsync(lstRecords As List(Of DbPcsPosPaymentsTransaction), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
    Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
  End Function

  Public Shared Async Function DeleteAsync(lstRecords As List(Of DbPcsPosPaymentsTransaction), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Int32)
    Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
  End Function
#End Region

#Region " Support"
  ''' <summary>
  ''' Counts actions the same way as ProcessMerge, reading rows with ReadAsync.
  ''' </summary>
  Protected Shared Async Function ProcessMergeAsync(atRecords() As DbPcsPosPaymentsTransaction, scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Changes)
    Dim intInserted As Integer
    Dim intUpdated As Integer
    Dim intDeleted As Integer

    Using drReader As SqlDataReader = Await scMerge.ExecuteReaderAsync()
      Try
        Do While Await drReader.ReadAsync()
          Select Case CStr(drReader(0)).ToLowerInvariant()
            Case "insert" : intInserted = intInserted + 1
            Case "update" : intUpdated = intUpdated + 1
            Case "delete" : intDeleted = intDeleted + 1
          End Select
        Loop
      Finally
        drReader.Close()
      End Try
    End Using

    Return New Changes(intInserted, intUpdated, intDeleted)
  End Function

  ''' <summary>
  ''' Stages rows exactly like UploadMergeRecordsToTemp, but awaits the bulk copy.
  ''' </summary>
  Protected Shared Async Function UploadMergeRecordsToTempAsync(atRecords() As DbPcsPosPaymentsTransaction, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
    Dim drRecord As DataRow

    ' Create a table to store the records.
    Using dtSource As DataTable = CreateBulkMergeTable()
      ' Populate the table
      For Each lstRecord In atRecords
        drRecord = dtSource.NewRow()
        lstRecord.SetRowMerge(drRecord)
        dtSource.Rows.Add(drRecord)
      Next

      ' Upload the records to the temp table
      Using bcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
        bcCopy.DestinationTableName = "#Source"
        For Each dcColumn As DataColumn In dtSource.Columns
          bcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
        Next
        Await bcCopy.WriteToServerAsync(dtSource)
      End Using
    End Using
  End Function

  ''' <summary>
  ''' Same table definition as CreateMergeSourceTempTable. Both texts must stay identical for the
  ''' two paths to agree with CreateBulkMergeTable.
  ''' </summary>
  Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
    Const QUERY As String = "CREATE TABLE [#Source] ([TransactionGuid] UNIQUEIDENTIFIER, [TransactionSaleID] BIGINT, [TransactionPaymentID] BIGINT, [TransactionAmount] DECIMAL(29,9), [TransactionAmount2] DECIMAL(29,9), [TransactonReceipt] TEXT, [TransactionRef] VARCHAR(MAX), [TransactionAuthNo] VARCHAR(MAX), [TransactionTimestamp] DATETIME, [TransactionReversed] BIT, [TransactionReversal] BIT, [TransactionReversalOf] UNIQUEIDENTIFIER, [TransactionAmountRounded] DECIMAL(29,9), [TransactionSurcharge] DECIMAL(29,9), [TransactionGiftCardCode] VARCHAR(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

    Using cmdExec As New SqlCommand(QUERY, scConnection, stTransaction)
      cmdExec.CommandTimeout = SQLTIMEOUT
      Await cmdExec.ExecuteNonQueryAsync()
    End Using
  End Function

  Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
    Const QUERY As String = "CREATE TABLE [#Source] ([TransactionGuid] UNIQUEIDENTIFIER)"

    Using cmdExec As New SqlCommand(QUERY, scConnection, stTransaction)
      cmdExec.CommandTimeout = SQLTIMEOUT
      Await cmdExec.ExecuteNonQueryAsync()
    End Using
  End Function

  Protected Shared Async Function DropSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
    Const QUERY As String = "DROP TABLE [#Source]"

    Using cmdExec As New SqlCommand(QUERY, scConnection, stTransaction)
      cmdExec.CommandTimeout = SQLTIMEOUT
      Await cmdExec.ExecuteNonQueryAsync()
    End Using
  End Function

  Protected Shared Async Function LoadFromScalarAsync(scCommand As SqlCommand) As Task(Of Object)
    Return Await scCommand.ExecuteScalarAsync()
  End Function

  Protected Shared Async Function LoadFromCommandAsync(scCommand As SqlCommand) As Task(Of DbPcsPosPaymentsTransaction)
    Dim oReturn As DbPcsPosPaymentsTransaction = Nothing

    Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
      Try
        If Await drReader.ReadAsync() Then
          oReturn = New DbPcsPosPaymentsTransaction(drReader)
        End If
      Finally
        drReader.Close()
      End Try
    End Using

    Return oReturn
  End Function

  Protected Shared Async Function LoadFromCommandListAsync(scCommand As SqlCommand) As Task(Of List(Of DbPcsPosPaymentsTransaction))
    Dim lstReturn As New List(Of DbPcsPosPaymentsTransaction)

    Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
      Try
        Do While Await drReader.ReadAsync()
          lstReturn.Add(New DbPcsPosPaymentsTransaction(drReader))
        Loop
      Finally
        drReader.Close()
      End Try
    End Using

    Return lstReturn
  End Function

  ''' <summary>
  ''' Follows BulkMerge step for step, including keeping the temp table after a failure inside a
  ''' caller's transaction and marking records saved only on success.
  ''' </summary>
  Protected Shared Async Function BulkMergeAsync(atRecords() As DbPcsPosPaymentsTransaction, blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Changes)
    Dim ltReturn As Changes
    Dim exError As Exception = Nothing

    Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)

    Try
      ' Upload records to be merged
      Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

      Using cmdMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
        ltReturn = Await ProcessMergeAsync(atRecords, cmdMerge, scConnection, stTransaction)
      End Using
    Catch ex As Exception
      exError = ex
    Finally
      ' Visual Basic does not allow Await inside a Finally block, so the drop runs synchronously
      ' here.
      If exError Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
    End Try

    If exError IsNot Nothing Then Throw exError

    ' Mark each of the records as not new.
    For Each drRecord In atRecords
      drRecord.m_blnIsNew = False
      drRecord.m_blnIsDirty = False
    Next

    Return ltReturn
  End Function

  ''' <summary>
  ''' Asynchronous form of BulkDelete, with the same staging, joined DELETE and drop rule.
  ''' </summary>
  Protected Shared Async Function BulkDeleteAsync(atRecords() As DbPcsPosPaymentsTransaction, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Int32)
    Dim drRecord As DataRow
    Dim intRecordsAffected As Int32
    Dim exError As Exception = Nothing

    Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

    Try
      Using dtSource As DataTable = CreateBulkDeleteTable()
        For Each lstRecord In atRecords
          drRecord = dtSource.NewRow()
          lstRecord.SetRowDelete(drRecord)
          dtSource.Rows.Add(drRecord)
        Next

        Using bcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
          bcCopy.DestinationTableName = "#Source"
          For Each dcColumn As DataColumn In dtSource.Columns
            bcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
          Next
          Await bcCopy.WriteToServerAsync(dtSource)
        End Using
      End Using

      Using cmdDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
        intRecordsAffected = Await cmdDelete.ExecuteNonQueryAsync()
      End Using
    Catch ex As Exception
      exError = ex
    Finally
      If exError Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
    End Try

    If exError IsNot Nothing Then Throw exError

    Return intRecordsAffected
  End Function
#End Region

#End Region

#End Region

#Region " Custom Methods"

#Region " Payments Reporting"
  ''' <summary>
  ''' Returns every payment row recorded against one sale, in no set order. A sale with none gives
  ''' an empty list.
  ''' </summary>
  Public Shared Function LoadBySaleID(lngSaleID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosPaymentsTransaction)
    Using cmdSelect As SqlCommand = CreateSelect({"[TransactionSaleID] = @TransactionSaleID"}, {CreateParam("@TransactionSaleID", SqlDbType.BigInt, lngSaleID)}, Nothing, scConnection, stTransaction)
      Return LoadFromCommandList(cmdSelect)
    End Using
  End Function

  ''' <summary>
  ''' Selects this table's columns in EscapedSelectFields order with the ppt alias, so the
  ''' positional constructor reads them correctly. Only transactions of complete sales in the given
  ''' shift are returned. This command keeps the default timeout rather than SQLTIMEOUT.
  ''' </summary>
  Public Shared Function LoadByShiftID(lngShiftID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosPaymentsTransaction)
    Dim strQuery As String =
"SELECT " & String.Join(", ", (From s In DbPcsPosPaymentsTransaction.EscapedSelectFields Select "ppt." & s)) & "
FROM [PosPaymentsTransaction] ppt
INNER JOIN [Sales] s ON ppt.[TransactionSaleID] = s.[fldSaleID]
WHERE s.[fldSaleComplete] = 1
AND s.[fldSalesShiftID] = @fldSalesShiftID"

    Using cmdSelect As New SqlCommand(strQuery, scConnection, stTransaction)
      cmdSelect.Parameters.Add(CreateParam("@fldSalesShiftID", SqlDbType.BigInt, lngShiftID))

      Return LoadFromCommandList(cmdSelect)
    End Using
  End Function

  ''' <summary>
  ''' TransactionReversed and TransactionReversal are compared with =, so a row with NULL in either
  ''' column is returned neither for True nor for False.
  ''' </summary>
  Public Shared Function LoadBySaleIDReversedReversal(lngSaleID As Int64, blnReversed As Boolean, blnReversal As Boolean, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosPaymentsTransaction)
    Using cmdSelect As SqlCommand = CreateSelect({"[TransactionSaleID] = @TransactionSaleID", "[TransactionReversed] = @TransactionReversed", "[TransactionReversal] = @TransactionReversal"},
      {CreateParam("@TransactionSaleID", SqlDbType.BigInt, lngSaleID), CreateParam("@TransactionReversed", SqlDbType.Bit, blnReversed), CreateParam("@TransactionReversal", SqlDbType.Bit, blnReversal)}, Nothing, scConnection, stTransaction)
      Return LoadFromCommandList(cmdSelect)
    End Using
  End Function

  ''' <summary>
  ''' Produces, for one shift, the summed paid amount per payment ID. The first query collects the
  ''' IDs whose fldPaymentProcess is CASH, and the second reads every transaction of the shift's
  ''' sales; unlike LoadByShiftID and the shift totals below, it does not filter on fldSaleComplete.
  ''' Example: with ID 1 as cash, rows (1, 10.03, 10.05), (1, 5.00, NULL) and (2, 7.50, 7.52) give
  ''' {1: 15.05, 2: 7.50}.
  ''' </summary>
  Public Shared Function GetPaymentTotalsDictionary(lngShiftID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Dictionary(Of Integer, Decimal)
    Dim returnDictionary As New Dictionary(Of Integer, Decimal)
    Dim strQuery As String
    Dim cashIds As New List(Of Integer)

    ' LIKE with no wildcards matches CASH as a whole value, with case handled by the column's
    ' collation.
    strQuery = "SELECT [fldPaymentID] FROM [Payments] " &
               "WHERE [fldPaymentProcess] LIKE 'CASH'"

    Dim paidAmount As Decimal

    Using cmdSelect As New SqlCommand(strQuery, scConnection, stTransaction)
      Using drReader As SqlDataReader = cmdSelect.ExecuteReader()
        Do While drReader.Read()
          ' Each fldPaymentID is converted to Integer as it is added to the list.
          cashIds.Add(drReader(0))
        Loop
        drReader.Close()
      End Using
    End Using

    strQuery = "SELECT ppt.[TransactionPaymentID], ppt.[TransactionAmount], ppt.[TransactionAmountRounded] " &
               "FROM [PosPaymentsTransaction] ppt INNER JOIN [Sales] s ON s.[fldSaleID] = ppt.[TransactionSaleID] " &
               "WHERE s.[fldSalesShiftID] = @fldSalesShiftID"

    Using cmdSelect As New SqlCommand(strQuery, scConnection, stTransaction)
      ' AddWithValue infers the SQL type from the Long value, giving BigInt.
      cmdSelect.Parameters.AddWithValue("@fldSalesShiftID", lngShiftID)
      Using drReader As SqlDataReader = cmdSelect.ExecuteReader
        Do While drReader.Read
          ' A cash row whose TransactionAmountRounded is NULL uses its TransactionAmount instead.
          ' A NULL TransactionAmount cannot be assigned to a Decimal and throws.
          If cashIds.Contains(drReader(0)) Then
            paidAmount = If(drReader.IsDBNull(2), drReader(1), drReader(2))
          Else
            ' Non-cash rows always use TransactionAmount, even when a rounded amount is stored.
            paidAmount = drReader(1)
          End If

          ' Keys are converted from the BIGINT column to Integer, so an ID beyond the Integer
          ' range raises an OverflowException. Repeated IDs accumulate into a single entry.
          If returnDictionary.ContainsKey(drReader(0)) Then
            returnDictionary(drReader(0)) += paidAmount
          Else
            returnDictionary.Add(drReader(0), paidAmount)
          End If
        Loop
        drReader.Close()
      End Using
    End Using
    Return returnDictionary
  End Function

  ''' <summary>
  ''' Every row of the sale counts toward the sum, whatever its reversal flags. A sale with no rows
  ''' and one whose amounts cancel out both return 0.
  ''' </summary>
  Public Shared Function GetSaleTotal(lngSaleID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Decimal
    Dim strQuery As String = "SELECT SUM([TransactionAmount])
FROM [PosPaymentsTransaction]
WHERE [TransactionSaleID] = @fldSaleID"
    Dim val As Object
    Dim total As Decimal

    Using cmdSelect As New SqlCommand(strQuery, scConnection, stTransaction)
      cmdSelect.Parameters.AddWithValue("@fldSaleID", lngSaleID)

      val = cmdSelect.ExecuteScalar()

      ' SUM with no matching rows comes back as DBNull, and ExecuteScalar gives Nothing when there
      ' is no result row. Both cases leave total at 0.
      If (val IsNot Nothing) AndAlso Not (TypeOf val Is DBNull) Then
        total = CDec(val)
      End If
    End Using

    Return total
  End Function

  ''' <summary>
  ''' Sums TransactionAmount2 for one sale the way GetSaleTotal sums TransactionAmount. SUM skips
  ''' NULLs, so rows without a second amount add nothing, and a sale whose second amounts are all
  ''' NULL gives 0.
  ''' </summary>
  Public Shared Function GetSaleTotal2(lngSaleID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Decimal
    Dim strQuery As String = "SELECT SUM([TransactionAmount2])
FROM [PosPaymentsTransaction]
WHERE [TransactionSaleID] = @fldSaleID"
    Dim val As Object
    Dim total As Decimal

    Using cmdSelect As New SqlCommand(strQuery, scConnection, stTransaction)
      cmdSelect.Parameters.AddWithValue("@fldSaleID", lngSaleID)

      val = cmdSelect.ExecuteScalar()

      If (val IsNot Nothing) AndAlso Not (TypeOf val Is DBNull) Then
        total = CDec(val)
      End If
    End Using

    Return total
  End Function

  ''' <summary>
  ''' Sums TransactionAmount for one payment ID over the shift's completed sales, and no matching
  ''' rows gives 0. Unlike GetPaymentTotalsDictionary, cash rows are not replaced by their rounded
  ''' amount.
  ''' </summary>
  Public Shared Function GetShiftTotalByType(lngShiftID As Long, lngPaymentID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Decimal
    Dim strQuery As String = "SELECT SUM(ppt.[TransactionAmount])
FROM [PosPaymentsTransaction] ppt
INNER JOIN [Sales] s ON ppt.[TransactionSaleID] = s.[fldSaleID]
WHERE s.[fldSaleComplete] = 1
AND s.[fldSalesShiftID] = @fldSalesShiftID
AND ppt.[TransactionPaymentID] = @TransactionPaymentID"
    Dim val As Object
    Dim total As Decimal

    Using cmdSelect As New SqlCommand(strQuery, scConnection, stTransaction)
      cmdSelect.Parameters.AddWithValue("@fldSalesShiftID", lngShiftID)
      cmdSelect.Parameters.AddWithValue("@TransactionPaymentID", lngPaymentID)

      val = cmdSelect.ExecuteScalar()

      If (val IsNot Nothing) AndAlso Not (TypeOf val Is DBNull) Then
        total = CDec(val)
      End If
    End Using

    Return total
  End Function

  ''' <summary>
  ''' Sums TransactionAmount2 over all payment IDs of the shift's completed sales. NULL amounts are
  ''' skipped, and an empty result is reported as 0.
  ''' </summary>
  Public Shared Function GetShiftTotal2(lngShiftID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Decimal
    Dim strQuery As String = "SELECT SUM(ppt.[TransactionAmount2])
FROM [PosPaymentsTransaction] ppt
INNER JOIN [Sales] s ON ppt.[TransactionSaleID] = s.[fldSaleID]
WHERE s.[fldSaleComplete] = 1
AND s.[fldSalesShiftID] = @fldSalesShiftID"
    Dim val As Object
    Dim total As Decimal

    Using cmdSelect As New SqlCommand(strQuery, scConnection, stTransaction)
      cmdSelect.Parameters.AddWithValue("@fldSalesShiftID", lngShiftID)

      val = cmdSelect.ExecuteScalar()

      If (val IsNot Nothing) AndAlso Not (TypeOf val Is DBNull) Then
        total = CDec(val)
      End If
    End Using

    Return total
  End Function
#End Region

#End Region

End Class
