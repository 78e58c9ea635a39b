' Maps one row of the PosProductOptionItems table to an object that tracks whether it is new or
' changed, and moves it to and from SQL Server through the command builders and bulk helpers in
' the other partial files. A record is either built with a fresh key by the parameterless
' constructor, which marks it new, or read from a SqlDataReader, which leaves it as an existing,
' clean row. Property setters record edits in m_blnIsDirty and raise PropertyChanged. Save then
' picks INSERT, UPDATE or nothing from the two flags. The list overloads hand whole batches to
' BulkMerge and BulkDelete, and Changes carries the per-action counts back.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports System.ComponentModel

Partial Public Class DbPcsPosProductOptionItem
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' CommandTimeout counts seconds, so 30 allows each command 30 seconds before it is
    ''' cancelled.
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30
    ''' <summary>
    ''' Names both the extra Boolean column of the bulk-merge DataTable and the BIT column of
    ''' #Source that the MERGE tests before updating a matched row, so these uses must keep the same
    ''' spelling.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    Private m_gPosProductOptionItemID As Guid
    Private m_gPosProductOptionID As Guid
    Private m_intPosProductOptionItemOrder As Integer
    Private m_strPosProductOptionItemName As String
    Private m_strProductCode As String
    ''' <summary>
    ''' Set only by the parameterless constructor and cleared after a successful insert or bulk
    ''' merge; while True, Save inserts and Delete sends nothing.
    ''' </summary>
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by the non-key setters when a value actually changes; it decides whether Save issues an
    ''' UPDATE and is copied into the __MODIFIED__ column for merges.
    ''' </summary>
    Private m_blnIsDirty As Boolean

    ''' <summary>
    ''' Bracketed column names in the same order as the positions the reader constructor reads, 0
    ''' through 4.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields As String() = {"[PosProductOptionItemID]", "[PosProductOptionID]", "[PosProductOptionItemOrder]", "[PosProductOptionItemName]", "[ProductCode]"}

    Public Property PosProductOptionItemID() As Guid
        Get
            Return m_gPosProductOptionItemID
        End Get
        Set(ByVal gPosProductOptionItemID As Guid)
            ' Only a real change is stored and announced, so assigning the current key again
            ' raises no event; this setter does not touch m_blnIsDirty.
            If Not Object.Equals(m_gPosProductOptionItemID, gPosProductOptionItemID) Then
                m_gPosProductOptionItemID = gPosProductOptionItemID
                RaisePropertyChanged("PosProductOptionItemID")
            End If
        End Set
    End Property

    Public Property PosProductOptionID() As Guid
        Get
            Return m_gPosProductOptionID
        End Get
        Set(ByVal gPosProductOptionID As Guid)
            ' A different value marks the record dirty, so the next Save of an existing record
            ' sends an UPDATE.
            If Not Object.Equals(m_gPosProductOptionID, gPosProductOptionID) Then
                m_gPosProductOptionID = gPosProductOptionID
                m_blnIsDirty = True
                RaisePropertyChanged("PosProductOptionID")
            End If
        End Set
    End Property

    Public Property PosProductOptionItemOrder() As Int32
        Get
            Return m_intPosProductOptionItemOrder
        End Get
        Set(ByVal intPosProductOptionItemOrder As Int32)
            If Not Object.Equals(m_intPosProductOptionItemOrder, intPosProductOptionItemOrder) Then
                m_intPosProductOptionItemOrder = intPosProductOptionItemOrder
                m_blnIsDirty = True
                RaisePropertyChanged("PosProductOptionItemOrder")
            End If
        End Set
    End Property

    Public Property PosProductOptionItemName() As String
        Get
            Return m_strPosProductOptionItemName
        End Get
        Set(ByVal strPosProductOptionItemName As String)
            ' Object.Equals compares string contents, so assigning an equal string, or Nothing
            ' over Nothing, is not treated as a change.
            If Not Object.Equals(m_strPosProductOptionItemName, strPosProductOptionItemName) Then
                m_strPosProductOptionItemName = strPosProductOptionItemName
                m_blnIsDirty = True
                RaisePropertyChanged("PosProductOptionItemName")
            End If
        End Set
    End Property

    Public Property ProductCode() As String
        Get
            Return m_strProductCode
        End Get
        Set(ByVal strProductCode As String)
            If Not Object.Equals(m_strProductCode, strProductCode) Then
                m_strProductCode = strProductCode
                m_blnIsDirty = True
                RaisePropertyChanged("ProductCode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The key is made on the client, so the INSERT carries it and the object knows its ID before
    ''' it is saved; m_blnIsDirty stays False because the insert branch of Save does not check it.
    ''' </summary>
    Public Sub New()
        ' This is a new record, so generate a key
        m_gPosProductOptionItemID = Guid.NewGuid()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads columns by position, so the reader must return them in CreateSelect's order: ID,
    ''' option ID, order, name, product code. Only ProductCode is checked for DBNull; a NULL in any
    ''' other column makes its cast throw. The record starts as existing and clean.
    ''' </summary>
    Protected Sub New(ByVal drReader As SqlDataReader)
        m_gPosProductOptionItemID = CType(drReader.Item(0), Guid)
        m_gPosProductOptionID = CType(drReader.Item(1), Guid)
        m_intPosProductOptionItemOrder = CInt(drReader.Item(2))
        m_strPosProductOptionItemName = CStr(drReader.Item(3))
        m_strProductCode = If(drReader.IsDBNull(4), Nothing, CStr(drReader.Item(4)))
    End Sub

    ''' <summary>
    ''' Reads only the columns that Ordinals located, leaving each missing one at its default
    ''' (Guid.Empty, 0 or Nothing), so any column order or a partial column set can be read. As with
    ''' the positional constructor, the record starts as existing and clean.
    ''' </summary>
    Public Sub New(ByVal drReader As SqlDataReader, ByVal oOrdinals As Ordinals)
        If (oOrdinals.FieldPosProductOptionItemID > -1) Then
            m_gPosProductOptionItemID = CType(drReader.Item(oOrdinals.FieldPosProductOptionItemID), Guid)
        End If

        If (oOrdinals.FieldPosProductOptionID > -1) Then
            m_gPosProductOptionID = CType(drReader.Item(oOrdinals.FieldPosProductOptionID), Guid)
        End If

        If (oOrdinals.FieldPosProductOptionItemOrder > -1) Then
            m_intPosProductOptionItemOrder = CInt(drReader.Item(oOrdinals.FieldPosProductOptionItemOrder))
        End If

        If (oOrdinals.FieldPosProductOptionItemName > -1) Then
            m_strPosProductOptionItemName = CStr(drReader.Item(oOrdinals.FieldPosProductOptionItemName))
        End If

        If (oOrdinals.FieldProductCode > -1) Then
            m_strProductCode = If(drReader.IsDBNull(oOrdinals.FieldProductCode), Nothing, CStr(drReader.Item(oOrdinals.FieldProductCode)))
        End If
    End Sub

    ''' <summary>
    ''' Every setter calls this after the field is stored, with Me as the sender.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

    ''' <summary>
    ''' Fills parameters by index, relying on CreateInsert adding them in exactly this order; a
    ''' Nothing product code becomes DBNull.Value so the column is stored as NULL.
    ''' </summary>
    Protected Sub SetParamsInsert(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gPosProductOptionItemID
        scCommand.Parameters(1).Value = m_gPosProductOptionID
        scCommand.Parameters(2).Value = m_intPosProductOptionItemOrder
        scCommand.Parameters(3).Value = m_strPosProductOptionItemName
        scCommand.Parameters(4).Value = If(CObj(m_strProductCode), DBNull.Value)
    End Sub

    ''' <summary>
    ''' Index 0 is the key, which CreateUpdate uses only in its WHERE clause; the other indexes
    ''' follow its SET list.
    ''' </summary>
    Protected Sub SetParamsUpdate(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gPosProductOptionItemID
        scCommand.Parameters(1).Value = m_gPosProductOptionID
        scCommand.Parameters(2).Value = m_intPosProductOptionItemOrder
        scCommand.Parameters(3).Value = m_strPosProductOptionItemName
        scCommand.Parameters(4).Value = If(CObj(m_strProductCode), DBNull.Value)
    End Sub

    Protected Sub SetParamsDelete(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gPosProductOptionItemID
    End Sub

    ''' <summary>
    ''' Fills a row of CreateBulkMergeTable by index; column 5 is the __MODIFIED__ flag, which lets
    ''' the MERGE skip matched rows that were not edited.
    ''' </summary>
    Protected Sub SetRowMerge(ByVal drRow As DataRow)
        drRow.Item(0) = m_gPosProductOptionItemID
        drRow.Item(1) = m_gPosProductOptionID
        drRow.Item(2) = m_intPosProductOptionItemOrder
        drRow.Item(3) = m_strPosProductOptionItemName
        drRow.Item(4) = If(CObj(m_strProductCode), DBNull.Value)
        drRow.Item(5) = m_blnIsDirty
    End Sub

    ''' <summary>
    ''' Only the key is needed, since CreateBulkDelete joins on PosProductOptionItemID alone.
    ''' </summary>
    Protected Sub SetRowDelete(ByVal drRow As DataRow)
        drRow.Item(0) = m_gPosProductOptionItemID
    End Sub

    ' Record Counters

    Public Shared Function GetCount(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Dim integSqlWrk As Integer

        ' With no WHERE fragments or parameters, CreateCount counts every row; the command is
        ' disposed once the scalar has been read.
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            integSqlWrk = CInt(LoadFromScalar(scCommand))
        End Using

        Return integSqlWrk
    End Function

    ' Record Selectors

    Public Shared Function LoadAll(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosProductOptionItem)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Returns Nothing when no row has this key; LoadFromCommand keeps only the first row read.
    ''' </summary>
    Public Shared Function LoadByID(ByVal gPosProductOptionItemID As Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As DbPcsPosProductOptionItem
        Using scCommand As SqlCommand = CreateSelect(
            {"[PosProductOptionItemID] = @PosProductOptionItemID"},
            {CreateParam("@PosProductOptionItemID", SqlDbType.UniqueIdentifier, gPosProductOptionItemID)},
            Nothing, scConnection, stTransaction)

            Return LoadFromCommand(scCommand)
        End Using
    End Function

    ' Record Save

    Public Sub Save(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        ' Flags are cleared only after ExecuteNonQuery returns, so a failed command leaves the
        ' record new or dirty and a later Save repeats the same statement. An existing record that
        ' is not dirty causes no round trip.
        If m_blnIsNew Then
            Using scInsert As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scInsert)
                scInsert.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        Else
            If m_blnIsDirty Then
                Using scUpdate As SqlCommand = CreateUpdate(scConnection, stTransaction)
                    SetParamsUpdate(scUpdate)
                    scUpdate.ExecuteNonQuery()
                    m_blnIsNew = False
                    m_blnIsDirty = False
                End Using
            End If
        End If
    End Sub

    Public Sub Delete(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        ' A record that was never inserted has no row to remove, so no command is sent.
        If Not m_blnIsNew Then
            Using scDelete As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scDelete)
                scDelete.ExecuteNonQuery()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Only new or dirty records are uploaded, and insert and update are enabled but delete is not,
    ''' so table rows missing from the list stay. Example: of 3 records, one new and one edited, 2
    ''' are uploaded and the result is Inserted 1, Updated 1, Total 2. A new record has m_blnIsDirty
    ''' False but is still inserted, because it matches no target row.
    ''' </summary>
    Public Shared Function Save(ByVal lstRecords As List(Of DbPcsPosProductOptionItem), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        Dim llRecords As New LinkedList(Of DbPcsPosProductOptionItem)

        For Each lrecWrk As DbPcsPosProductOptionItem In lstRecords
            If lrecWrk.m_blnIsNew OrElse lrecWrk.m_blnIsDirty Then
                llRecords.AddLast(lrecWrk)
            End If
        Next

        Return BulkMerge(
            llRecords.ToArray(),
            True, True, False,
            scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Uploads every record and also enables delete; since CreateBulkMerge gets no partition
    ''' fields, every table row whose key is not in the list is deleted. Example: the table holds A,
    ''' B and C, and the list holds an edited A and a new D, so A is updated, D inserted, B and C
    ''' deleted, giving Total 4. An empty list deletes every row.
    ''' </summary>
    Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsPosProductOptionItem), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        Return BulkMerge(
            lstRecords.ToArray(),
            True, True, True,
            scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Deletes the rows whose keys appear in the list and returns how many rows were removed; the
    ''' records' own flags are left unchanged.
    ''' </summary>
    Public Shared Function Delete(ByVal lstRecords As List(Of DbPcsPosProductOptionItem), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Return BulkDelete(
            lstRecords.ToArray(),
            scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Total is computed once in the constructor, e.g. 2 inserted, 1 updated and 0 deleted give 3;
    ''' assigning a field later does not recompute it.
    ''' </summary>
    Public Structure Changes
        Public Total As Integer
        Public Inserted, Updated, Deleted As Integer

        Public Sub New(ByVal intInserted As Integer, ByVal intUpdated As Integer, ByVal intDeleted As Integer)
            Total = intInserted + intUpdated + intDeleted
            Inserted = intInserted
            Updated = intUpdated
            Deleted = intDeleted
        End Sub
    End Structure

    ''' <summary>
    ''' Finds each column's position by name so the reader constructor can accept any column order;
    ''' a position of -1 means the column is absent.
    ''' </summary>
    Public NotInheritable Class Ordinals
        Public FieldPosProductOptionItemID As Integer
        Public FieldPosProductOptionID As Integer
        Public FieldPosProductOptionItemOrder As Integer
        Public FieldPosProductOptionItemName As Integer
        Public FieldProductCode As Integer

        Public Sub New(ByVal drReader As SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)

            ' Names are lowercased once so the lookups below ignore case; if two columns share a
            ' name, IndexOf returns the first.
            For intField As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intField).ToLower())
            Next

            ' The prefix is joined on before lowercasing, so a prefix of "Item" finds a column
            ' named ItemProductCode in any case, while no prefix searches for the bare name.
            FieldPosProductOptionItemID = lstFields.IndexOf(((If(strFieldPrefix, String.Empty)) & "PosProductOptionItemID").ToLower())
            FieldPosProductOptionID = lstFields.IndexOf(((If(strFieldPrefix, String.Empty)) & "PosProductOptionID").ToLower())
            FieldPosProductOptionItemOrder = lstFields.IndexOf(((If(strFieldPrefix, String.Empty)) & "PosProductOptionItemOrder").ToLower())
            FieldPosProductOptionItemName = lstFields.IndexOf(((If(strFieldPrefix, String.Empty)) & "PosProductOptionItemName").ToLower())
            FieldProductCode = lstFields.IndexOf(((If(strFieldPrefix, String.Empty)) & "ProductCode").ToLower())
        End Sub

    End Class

End Class
