' Maps rows of the SQL Server table [PosShopifyOrderPickItems] to change-tracked objects, and
' reads, inserts, updates and deletes them either one record at a time or in batches. Property
' setters mark an instance dirty and raise PropertyChanged. Instances made with the parameterless
' constructor count as new, while those built from a data reader count as stored and clean.
' Single-record Save and Delete build parameterised commands whose parameters are filled by index,
' so each Create* builder and its SetParams* partner must keep the same column order. Batch calls
' create a session temp table [#Source] on the caller's connection, bulk-copy the records into it,
' run a MERGE or a joined DELETE against it, and then drop it; the caller owns the connection and
' any transaction throughout.
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Threading.Tasks

Public Class DbPcsPosShopifyOrderPickItem
    Implements INotifyPropertyChanged

    'timeout for all commands on this table
    Public Const SQLTIMEOUT As Integer = 30

    ' lista dei campi prefissata con gli alias       
    Public Shared ReadOnly EscapedSelectFields() As String = {"[OrderPickItemID]", "[OrderPickID]", "[OrderPickItemShopifyID]", "[ProductCode]", "[OrderPickItemWeightBased]", "[OrderPickItemQuantity]", "[OrderPickItemWeight]", "[OrderPickItemNotes]", "[OrderPickItemTaxable]", "[OrderPickItemUnitPriceIncTax]", "[OrderPickItemUnitPriceTax]"}

    ''' <summary>
    ''' Raised only through RaisePropertyChanged, which each setter calls after it has stored a
    ''' value that differs from the old one.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Used in the bulk-merge to track if any values changed, if not it won't perform the update
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD = "__MODIFIED__"

    'valori del record

    Private m_gOrderPickItemID As Guid 'PK
    ''' <summary>
    ''' The remaining fields hold one column each, in the column order used by the SQL text, the
    ''' DataTable and the reader constructors; each field's type sets the SQL type it is sent as,
    ''' for example Long as BIGINT and Decimal as DECIMAL.
    ''' </summary>
    Private m_gOrderPickID As Guid
    Private m_lngOrderPickItemShopifyID As Long
    Private m_strProductCode As String
    Private m_blnOrderPickItemWeightBased As Boolean
    Private m_intOrderPickItemQuantity As Integer
    Private m_decOrderPickItemWeight As Decimal
    Private m_strOrderPickItemNotes As String
    Private m_blnOrderPickItemTaxable As Boolean
    Private m_decOrderPickItemUnitPriceIncTax As Decimal
    Private m_decOrderPickItemUnitPriceTax As Decimal

    'flag di lavoro
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by every setter except the key's, and cleared after a successful save. Together with
    ''' m_blnIsNew it decides what Save does: INSERT when new, UPDATE when only dirty, nothing
    ''' otherwise. SetRowMerge also copies it into the merge flag column.
    ''' </summary>
    Private m_blnIsDirty As Boolean

    ''' <summary>
    ''' Unlike the other setters, this one raises PropertyChanged but leaves m_blnIsDirty alone, so
    ''' changing only the key of a stored record does not by itself make Save send an UPDATE. For a
    ''' stored record the UPDATE's WHERE clause uses this value, so it has to name the row being
    ''' changed.
    ''' </summary>
    Public Property OrderPickItemID() As Guid
        Get
            Return m_gOrderPickItemID
        End Get
        Set(ByVal gValue As Guid)
            ' Object.Equals compares the boxed values, so assigning the value already held raises
            ' no event and leaves the dirty flag as it was.
            If Not Object.Equals(m_gOrderPickItemID, gValue) Then

                m_gOrderPickItemID = gValue

                RaisePropertyChanged("OrderPickItemID")

            End If
        End Set
    End Property

    Public Property OrderPickID() As Guid
        Get
            Return m_gOrderPickID
        End Get
        Set(ByVal gValue As Guid)
            If Not Object.Equals(m_gOrderPickID, gValue) Then

                m_gOrderPickID = gValue

                ' The same compare-then-mark pattern runs in every remaining setter: only a real
                ' change sets the dirty flag. The event fires after the field is stored, so
                ' handlers that read the property see the new value.
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickID")

            End If
        End Set
    End Property

    Public Property OrderPickItemShopifyID() As Long
        Get
            Return m_lngOrderPickItemShopifyID
        End Get
        Set(ByVal lngValue As Long)
            If Not Object.Equals(m_lngOrderPickItemShopifyID, lngValue) Then

                m_lngOrderPickItemShopifyID = lngValue

                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickItemShopifyID")

            End If
        End Set
    End Property

    Public Property ProductCode() As String
        Get
            Return m_strProductCode
        End Get
        Set(ByVal strValue As String)
            ' For strings, Object.Equals compares text by value, so assigning an equal string is
            ' ignored. Nothing and an empty string count as different, so replacing one with the
            ' other marks the record dirty.
            If Not Object.Equals(m_strProductCode, strValue) Then

                m_strProductCode = strValue

                m_blnIsDirty = True
                RaisePropertyChanged("ProductCode")

            End If
        End Set
    End Property

    Public Property OrderPickItemWeightBased() As Boolean
        Get
            Return m_blnOrderPickItemWeightBased
        End Get
        Set(ByVal blnValue As Boolean)
            If Not Object.Equals(m_blnOrderPickItemWeightBased, blnValue) Then

                m_blnOrderPickItemWeightBased = blnValue

                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickItemWeightBased")

            End If
        End Set
    End Property

    Public Property OrderPickItemQuantity() As Integer
        Get
            Return m_intOrderPickItemQuantity
        End Get
        Set(ByVal intValue As Integer)
            If Not Object.Equals(m_intOrderPickItemQuantity, intValue) Then

                m_intOrderPickItemQuantity = intValue

                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickItemQuantity")

            End If
        End Set
    End Property

    Public Property OrderPickItemWeight() As Decimal
        Get
            Return m_decOrderPickItemWeight
        End Get
        Set(ByVal decValue As Decimal)
            ' Decimal equality ignores scale, so replacing 1.0 with 1.00 counts as no change: no
            ' event is raised and the dirty flag is not set.
            If Not Object.Equals(m_decOrderPickItemWeight, decValue) Then

                m_decOrderPickItemWeight = decValue

                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickItemWeight")

            End If
        End Set
    End Property

    Public Property OrderPickItemNotes() As String
        Get
            Return m_strOrderPickItemNotes
        End Get
        Set(ByVal strValue As String)
            If Not Object.Equals(m_strOrderPickItemNotes, strValue) Then

                m_strOrderPickItemNotes = strValue

                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickItemNotes")

            End If
        End Set
    End Property

    Public Property OrderPickItemTaxable() As Boolean
        Get
            Return m_blnOrderPickItemTaxable
        End Get
        Set(ByVal blnValue As Boolean)
            If Not Object.Equals(m_blnOrderPickItemTaxable, blnValue) Then

                m_blnOrderPickItemTaxable = blnValue

                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickItemTaxable")

            End If
        End Set
    End Property

    Public Property OrderPickItemUnitPriceIncTax() As Decimal
        Get
            Return m_decOrderPickItemUnitPriceIncTax
        End Get
        Set(ByVal decValue As Decimal)
            If Not Object.Equals(m_decOrderPickItemUnitPriceIncTax, decValue) Then

                m_decOrderPickItemUnitPriceIncTax = decValue

                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickItemUnitPriceIncTax")

            End If
        End Set
    End Property

    Public Property OrderPickItemUnitPriceTax() As Decimal
        Get
            Return m_decOrderPickItemUnitPriceTax
        End Get
        Set(ByVal decValue As Decimal)
            If Not Object.Equals(m_decOrderPickItemUnitPriceTax, decValue) Then

                m_decOrderPickItemUnitPriceTax = decValue

                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickItemUnitPriceTax")

            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the index of each column in one particular reader, found by name, so the reader's
    ''' columns may come in any order or carry a prefix. An index of -1 means the column is absent,
    ''' and the matching field is then left at its default.
    ''' </summary>
    Public NotInheritable Class Ordinals
        Public FieldOrderPickItemID As Integer
        Public FieldOrderPickID As Integer
        Public FieldOrderPickItemShopifyID As Integer
        Public FieldProductCode As Integer
        Public FieldOrderPickItemWeightBased As Integer
        Public FieldOrderPickItemQuantity As Integer
        Public FieldOrderPickItemWeight As Integer
        Public FieldOrderPickItemNotes As Integer
        Public FieldOrderPickItemTaxable As Integer
        Public FieldOrderPickItemUnitPriceIncTax As Integer
        Public FieldOrderPickItemUnitPriceTax As Integer

        ''' <summary>
        ''' The list of lowercase column names is built once, so a single Ordinals can be reused for
        ''' every row of the same reader.
        ''' </summary>
        Public Sub New(ByVal drReader As SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
            Dim lstColumns As New List(Of String)

            For intIndex As Integer = 0 To drReader.FieldCount - 1
                lstColumns.Add(drReader.GetName(intIndex).ToLower)
            Next

            ' If(strFieldPrefix, String.Empty) treats a Nothing prefix as no prefix, and both
            ' sides are lowercased so the match ignores case. Example: with prefix "Item_" and a
            ' reader column "ITEM_ORDERPICKITEMID" at index 2, this gives 2; a missing column
            ' gives -1 from List.IndexOf. If two columns share a name, the first one wins.
            FieldOrderPickItemID = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickItemID").ToLower)
            FieldOrderPickID = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickID").ToLower)
            FieldOrderPickItemShopifyID = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickItemShopifyID").ToLower)
            FieldProductCode = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "ProductCode").ToLower)
            FieldOrderPickItemWeightBased = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickItemWeightBased").ToLower)
            FieldOrderPickItemQuantity = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickItemQuantity").ToLower)
            FieldOrderPickItemWeight = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickItemWeight").ToLower)
            FieldOrderPickItemNotes = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickItemNotes").ToLower)
            FieldOrderPickItemTaxable = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickItemTaxable").ToLower)
            FieldOrderPickItemUnitPriceIncTax = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickItemUnitPriceIncTax").ToLower)
            FieldOrderPickItemUnitPriceTax = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "OrderPickItemUnitPriceTax").ToLower)
        End Sub

    End Class

    ''' <summary>
    ''' Creates a record that Save will INSERT: the key is generated here and m_blnIsNew is set,
    ''' while m_blnIsDirty stays False. Every other field keeps its type default (Guid.Empty, 0,
    ''' False or Nothing) until assigned.
    ''' </summary>
    Public Sub New()
        m_gOrderPickItemID = Guid.NewGuid
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads columns 0 to 10 strictly by position, so it works only with a reader whose columns
    ''' follow the SELECT order of CreateSelect and LoadByOrderPickID. Neither flag is set, so the
    ''' record counts as already stored and unmodified, and each value is converted from Object to
    ''' the field type at run time.
    ''' </summary>
    Protected Sub New(ByVal drReader As SqlDataReader)

        'gestisco i null in maniera diversa... perchè dovrebbero essere null-safe
        m_gOrderPickItemID = drReader(0)

        m_gOrderPickID = drReader(1)
        m_lngOrderPickItemShopifyID = drReader(2)
        m_strProductCode = drReader(3)
        m_blnOrderPickItemWeightBased = drReader(4)
        m_intOrderPickItemQuantity = drReader(5)
        m_decOrderPickItemWeight = drReader(6)
        m_strOrderPickItemNotes = drReader(7)
        m_blnOrderPickItemTaxable = drReader(8)
        m_decOrderPickItemUnitPriceIncTax = drReader(9)
        m_decOrderPickItemUnitPriceTax = drReader(10)

    End Sub

    ''' <summary>
    ''' Public variant for readers with any column order or extra columns. Each field is read only
    ''' when its ordinal is 0 or more, so absent columns leave their defaults. Both flags stay
    ''' False, so the result is treated as a stored, unmodified record.
    ''' </summary>
    Public Sub New(ByVal drReader As SqlDataReader, ByVal oOrdinals As Ordinals)

        'gestisco i null in maniera diversa... perchè dovrebbero essere null-safe
        If oOrdinals.FieldOrderPickItemID > -1 Then m_gOrderPickItemID = drReader(oOrdinals.FieldOrderPickItemID)
        If oOrdinals.FieldOrderPickID > -1 Then m_gOrderPickID = drReader(oOrdinals.FieldOrderPickID)

        If oOrdinals.FieldOrderPickItemShopifyID > -1 Then m_lngOrderPickItemShopifyID = drReader(oOrdinals.FieldOrderPickItemShopifyID)
        If oOrdinals.FieldProductCode > -1 Then m_strProductCode = drReader(oOrdinals.FieldProductCode)
        If oOrdinals.FieldOrderPickItemWeightBased > -1 Then m_blnOrderPickItemWeightBased = drReader(oOrdinals.FieldOrderPickItemWeightBased)
        If oOrdinals.FieldOrderPickItemQuantity > -1 Then m_intOrderPickItemQuantity = drReader(oOrdinals.FieldOrderPickItemQuantity)
        If oOrdinals.FieldOrderPickItemWeight > -1 Then m_decOrderPickItemWeight = drReader(oOrdinals.FieldOrderPickItemWeight)
        If oOrdinals.FieldOrderPickItemNotes > -1 Then m_strOrderPickItemNotes = drReader(oOrdinals.FieldOrderPickItemNotes)
        If oOrdinals.FieldOrderPickItemTaxable > -1 Then m_blnOrderPickItemTaxable = drReader(oOrdinals.FieldOrderPickItemTaxable)
        If oOrdinals.FieldOrderPickItemUnitPriceIncTax > -1 Then m_decOrderPickItemUnitPriceIncTax = drReader(oOrdinals.FieldOrderPickItemUnitPriceIncTax)
        If oOrdinals.FieldOrderPickItemUnitPriceTax > -1 Then m_decOrderPickItemUnitPriceTax = drReader(oOrdinals.FieldOrderPickItemUnitPriceTax)

    End Sub

#Region "Events"
    ''' <summary>
    ''' Protected so that derived classes can notify as well. The string passed must match the
    ''' property name exactly, because PropertyChanged listeners identify the changed property by
    ''' that name.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

#End Region

    Protected Sub SetParamsInsert(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gOrderPickItemID
        scCommand.Parameters(1).Value = m_gOrderPickID
        scCommand.Parameters(2).Value = m_lngOrderPickItemShopifyID
        scCommand.Parameters(3).Value = m_strProductCode
        scCommand.Parameters(4).Value = m_blnOrderPickItemWeightBased
        scCommand.Parameters(5).Value = m_intOrderPickItemQuantity
        scCommand.Parameters(6).Value = m_decOrderPickItemWeight
        scCommand.Parameters(7).Value = m_strOrderPickItemNotes
        scCommand.Parameters(8).Value = m_blnOrderPickItemTaxable
        scCommand.Parameters(9).Value = m_decOrderPickItemUnitPriceIncTax
        scCommand.Parameters(10).Value = m_decOrderPickItemUnitPriceTax
    End Sub

    ''' <summary>
    ''' Follows CreateUpdate's parameter order. Index 0 is the key and feeds only the WHERE clause;
    ''' indexes 1 to 10 supply the SET values.
    ''' </summary>
    Protected Sub SetParamsUpdate(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gOrderPickItemID
        scCommand.Parameters(1).Value = m_gOrderPickID
        scCommand.Parameters(2).Value = m_lngOrderPickItemShopifyID
        scCommand.Parameters(3).Value = m_strProductCode
        scCommand.Parameters(4).Value = m_blnOrderPickItemWeightBased
        scCommand.Parameters(5).Value = m_intOrderPickItemQuantity
        scCommand.Parameters(6).Value = m_decOrderPickItemWeight
        scCommand.Parameters(7).Value = m_strOrderPickItemNotes
        scCommand.Parameters(8).Value = m_blnOrderPickItemTaxable
        scCommand.Parameters(9).Value = m_decOrderPickItemUnitPriceIncTax
        scCommand.Parameters(10).Value = m_decOrderPickItemUnitPriceTax
    End Sub

    ''' <summary>
    ''' Only the key is needed; CreateDelete adds exactly one parameter.
    ''' </summary>
    Protected Sub SetParamsDelete(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gOrderPickItemID
    End Sub

    ''' <summary>
    ''' Writes one row of the table from CreateBulkMergeTable by column index, where 11 is the
    ''' modified flag. A record that is new but never edited therefore carries 0 there. That matters
    ''' only when its key already exists in the target: the MERGE then matches the row, skips the
    ''' update, and the record's values are not written.
    ''' </summary>
    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = m_gOrderPickItemID
        drRow(1) = m_gOrderPickID
        drRow(2) = m_lngOrderPickItemShopifyID
        drRow(3) = m_strProductCode
        drRow(4) = m_blnOrderPickItemWeightBased
        drRow(5) = m_intOrderPickItemQuantity
        drRow(6) = m_decOrderPickItemWeight
        drRow(7) = m_strOrderPickItemNotes
        drRow(8) = m_blnOrderPickItemTaxable
        drRow(9) = m_decOrderPickItemUnitPriceIncTax
        drRow(10) = m_decOrderPickItemUnitPriceTax
        drRow(11) = m_blnIsDirty
    End Sub

    ''' <summary>
    ''' The delete staging table has only the key column, at index 0.
    ''' </summary>
    Protected Sub SetRowDelete(drRow As DataRow)
        drRow(0) = m_gOrderPickItemID
    End Sub

    ''' <summary>
    ''' No WHERE fragments are passed, so this counts every row in the table; the Object returned by
    ''' ExecuteScalar is converted to Integer on return.
    ''' </summary>
    Public Shared Function GetCount(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromScalar(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Same count as GetCount, using ExecuteScalarAsync.
    ''' </summary>
    Public Shared Async Function GetCountAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromScalarAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' No ORDER BY is added, so the list comes back in whatever order the server returns. An empty
    ''' table gives an empty list, not Nothing.
    ''' </summary>
    Public Shared Function LoadAll(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosShopifyOrderPickItem)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Same query as LoadAll; rows are read with ReadAsync.
    ''' </summary>
    Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosShopifyOrderPickItem))
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Returns Nothing when no row has this key. The key is sent as a UNIQUEIDENTIFIER parameter,
    ''' and only the first row read is turned into a record.
    ''' </summary>
    Public Shared Function LoadByID(ByVal gOrderPickItemID As Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As DbPcsPosShopifyOrderPickItem
        Using scCommand As SqlCommand = CreateSelect({"[OrderPickItemID] = @OrderPickItemID"},
                                            {CreateParam("@OrderPickItemID", SqlDbType.UniqueIdentifier, gOrderPickItemID)},
                                            Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Same lookup as LoadByID, awaited; it also yields Nothing when the key is not found.
    ''' </summary>
    Public Shared Async Function LoadByIDAsync(ByVal gOrderPickItemID As Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsPosShopifyOrderPickItem)
        Using scCommand As SqlCommand = CreateSelect({"[OrderPickItemID] = @OrderPickItemID"},
                                            {CreateParam("@OrderPickItemID", SqlDbType.UniqueIdentifier, gOrderPickItemID)},
                                            Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Builds its own SELECT instead of using CreateSelect, but with the same column order, because
    ''' rows become objects through the positional constructor. There is no ORDER BY, and an
    ''' OrderPickID with no items yields an empty list.
    ''' </summary>
    Public Shared Function LoadByOrderPickID(ByVal gOrderPickID As Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosShopifyOrderPickItem)
        Dim lstReturn As New List(Of DbPcsPosShopifyOrderPickItem)
        Dim strQuery As String

        strQuery = "SELECT [OrderPickItemID], [OrderPickID], [OrderPickItemShopifyID], [ProductCode], [OrderPickItemWeightBased], [OrderPickItemQuantity], [OrderPickItemWeight], [OrderPickItemNotes], [OrderPickItemTaxable], [OrderPickItemUnitPriceIncTax], [OrderPickItemUnitPriceTax]" & vbCrLf &
            "FROM [PosShopifyOrderPickItems]" & vbCrLf &
            "WHERE [OrderPickID] = @OrderPickID"

        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT

            ' The parent key is passed as a typed parameter, so the query text stays the same for
            ' every call.
            scCommand.Parameters.Add("@OrderPickID", SqlDbType.UniqueIdentifier).Value = gOrderPickID

            ' Each row is converted before the next Read, because a SqlDataReader exposes only its
            ' current row.
            Using drReader As SqlDataReader = scCommand.ExecuteReader
                Try
                    Do While drReader.Read
                        lstReturn.Add(New DbPcsPosShopifyOrderPickItem(drReader))
                    Loop

                Finally
                    drReader.Close()

                End Try
            End Using
        End Using

        Return lstReturn
    End Function

    ''' <summary>
    ''' Same query and conversion as LoadByOrderPickID, with execution and each read awaited.
    ''' </summary>
    Public Shared Async Function LoadByOrderPickIDAsync(ByVal gOrderPickID As Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosShopifyOrderPickItem))
        Dim lstReturn As New List(Of DbPcsPosShopifyOrderPickItem)
        Dim strQuery As String

        strQuery = "SELECT [OrderPickItemID], [OrderPickID], [OrderPickItemShopifyID], [ProductCode], [OrderPickItemWeightBased], [OrderPickItemQuantity], [OrderPickItemWeight], [OrderPickItemNotes], [OrderPickItemTaxable], [OrderPickItemUnitPriceIncTax], [OrderPickItemUnitPriceTax]" & vbCrLf &
            "FROM [PosShopifyOrderPickItems]" & vbCrLf &
            "WHERE [OrderPickID] = @OrderPickID"

        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT

            scCommand.Parameters.Add("@OrderPickID", SqlDbType.UniqueIdentifier).Value = gOrderPickID

            ' ExecuteReaderAsync and ReadAsync are awaited in turn, and each row is converted
            ' before the next read advances the reader.
            Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync
                Try
                    Do While Await drReader.ReadAsync
                        lstReturn.Add(New DbPcsPosShopifyOrderPickItem(drReader))
                    Loop

                Finally
                    drReader.Close()

                End Try
            End Using
        End Using

        Return lstReturn
    End Function

    ''' <summary>
    ''' Chooses the statement from the two flags. New records get an INSERT even when nothing was
    ''' edited; stored dirty records get an UPDATE of all ten non-key columns; stored clean records
    ''' send nothing. The connection must already be open, and if a local transaction is active on
    ''' it, that transaction must be passed so SqlClient accepts the command.
    ''' </summary>
    Public Sub Save(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        If m_blnIsNew Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)

                scCommand.ExecuteNonQuery()

                ' The flags are reset only after ExecuteNonQuery returns. If it throws, the record
                ' keeps its new or dirty state, and a later Save repeats the same action.
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using

        ElseIf m_blnIsDirty Then
            ' The affected-row count from ExecuteNonQuery is discarded, so completing here means
            ' only that no exception was raised.
            Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCommand)
                scCommand.ExecuteNonQuery()

                m_blnIsNew = False
                m_blnIsDirty = False
            End Using

        End If
    End Sub

    'accetta l'oggetto aperto e lo salva con i cambiamenti e lo lascia aperto (la transazione la gestisce il chiamante)
#Disable Warning BC42301 ' Commenti XML in una sessione non sono validi. Il tag '<param>' è duplicato.
    ''' <summary>
    ''' Save the object with open connections
    ''' </summary>
    ''' <remarks></remarks>
    ''' <param name="scConnection">Connection to the database opened by the caller</param>
    ''' <param name="stTransaction">Optional transaction, if null no transaction is openned, neither committed or rollbacked</param>
    Public Async Function SaveAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        ' Follows the same branching as Save. The flags are reset only after the awaited
        ' ExecuteNonQueryAsync completes without an exception.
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

    'accetta l'oggetto aperto e lo cancella (la transazione la gestisce il chiamante)
    ''' <summary>
    ''' Delete the object with the open connections
    ''' </summary>
    ''' <remarks></remarks>
    ''' <param name="scConnection">Connection to the database opened by the caller</param>
    ''' <param name="stTransaction">Optional transaction, if null no transaction is openned, neither committed or rollbacked</param>
    Public Sub Delete(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        ' A record that was never saved has no row, so nothing is sent for it. After a delete,
        ' both flags are left as they were.
        If Not m_blnIsNew Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)

                scCommand.ExecuteNonQuery()
            End Using
        End If
    End Sub

    'accetta l'oggetto aperto e lo cancella (la transazione la gestisce il chiamante)
    ''' <summary>
    ''' Delete the object with the open connections
    ''' </summary>
    ''' <remarks></remarks>
    ''' <param name="scConnection">Connection to the database opened by the caller</param>
    ''' <param name="stTransaction">Optional transaction, if null no transaction is openned, neither committed or rollbacked</param>
    Public Async Function DeleteAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        ' Same check as Delete, with the command awaited; both flags stay unchanged.
        If Not m_blnIsNew Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                Await scCommand.ExecuteNonQueryAsync
            End Using
        End If
    End Function


#Disable Warning BC42301 ' Commenti XML in una sessione non sono validi. Il tag '<param>' è duplicato.
    ''' <summary>
    ''' Save the list of records with the open connections.  
    ''' </summary>
    ''' <remarks>Actions are performed in batch, therefore the implementation might limit the maximum number of records depending on the spából
    ''' type</remarks>
    ''' <param name="lstRecords">List of records to save</param>
    ''' <param name="scConnection">Connection to the database opened by the caller</param>
    ''' <param name="stTransaction">Optional transaction, if null no transaction is openned, neither committed or rollbacked</param>
    Public Shared Function Save(ByVal lstRecords As List(Of DbPcsPosShopifyOrderPickItem), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
#Enable Warning BC42301 ' Commenti XML in una sessione non sono validi. Il tag '<param>' è duplicato.
        ' Collects only records that are new or dirty, so clean stored records are not sent, and
        ' ToArray keeps their order. The merge runs with delete turned off, so rows missing from
        ' the list stay in the table.
        Dim lstNewRecords As New LinkedList(Of DbPcsPosShopifyOrderPickItem)

        For Each oRecord As DbPcsPosShopifyOrderPickItem In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then
                lstNewRecords.AddLast(oRecord)
            End If
        Next

        ' When nothing is new or dirty, the array is empty; BulkMerge still creates and drops
        ' [#Source] and returns a Changes of all zeros.
        Return BulkMerge(lstNewRecords.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    'accetta l'oggetto aperto e lo salva con i cambiamenti e lo lascia aperto (la transazione la gestisce il chiamante)
#Disable Warning BC42301 ' Commenti XML in una sessione non sono validi. Il tag '<param>' è duplicato.
    ''' <summary>
    ''' Save the list of records with the open connections.  
    ''' </summary>
    ''' <remarks>Actions are performed in batch, therefore the implementation might limit the maximum number of records depending on the spából
    ''' type</remarks>
    ''' <param name="lstRecords">List of records to save</param>
    ''' <param name="scConnection">Connection to the database opened by the caller</param>
    ''' <param name="stTransaction">Optional transaction, if null no transaction is openned, neither committed or rollbacked</param>
    Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsPosShopifyOrderPickItem), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
#Enable Warning BC42301 ' Commenti XML in una sessione non sono validi. Il tag '<param>' è duplicato.
        ' Sends the whole list with insert, update and delete all on and no partition fields, so
        ' the MERGE deletes every table row whose key is not in the list. Example: the table holds
        ' A, B and C, and the list holds A (dirty) and D (new); A is updated, D inserted, B and C
        ' deleted, giving Inserted 1, Updated 1, Deleted 2, Total 4. An empty list deletes every
        ' row.
        Return BulkMerge(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    'accetta l'oggetto aperto e lo cancella (la transazione la gestisce il chiamante)
#Disable Warning BC42301 ' Commenti XML in una sessione non sono validi. Il tag '<param>' è duplicato.
    ''' <summary>
    ''' Delete the list of records with the open connections.  
    ''' </summary>
    ''' <remarks>Actions are performed in batch, therefore the implementation might limit the maximum number of records depending on the spából
    ''' type</remarks>
    ''' <param name="lstRecords">List of records to save</param>
    ''' <param name="scConnection">Connection to the database opened by the caller</param>
    ''' <param name="stTransaction">Optional transaction, if null no transaction is openned, neither committed or rollbacked</param>
    Public Shared Function Delete(ByVal lstRecords As List(Of DbPcsPosShopifyOrderPickItem), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
#Enable Warning BC42301 ' Commenti XML in una sessione non sono validi. Il tag '<param>' è duplicato.
        ' Returns the number of table rows actually deleted, which is lower than the list length
        ' when some records have no row. The records' flags are not touched.
        Return BulkDelete(lstRecords.ToArray, scConnection, stTransaction)
    End Function

#Disable Warning BC42301 ' Commenti XML in una sessione non sono validi. Il tag '<param>' è duplicato.
    ''' <summary>
    ''' Save the list of records with the open connections.  
    ''' </summary>
    ''' <remarks>Actions are performed in batch, therefore the implementation might limit the maximum number of records depending on the spából
    ''' type</remarks>
    ''' <param name="lstRecords">List of records to save</param>
    ''' <param name="scConnection">Connection to the database opened by the caller</param>
    ''' <param name="stTransaction">Optional transaction, if null no transaction is openned, neither committed or rollbacked</param>
    Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of DbPcsPosShopifyOrderPickItem), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
#Enable Warning BC42301 ' Commenti XML in una sessione non sono validi. Il tag '<param>' è duplicato.
        ' Same filter as the synchronous list Save: only new or dirty records go to the merge, and
        ' delete stays off.
        Dim lstNewRecords As New LinkedList(Of DbPcsPosShopifyOrderPickItem)
        Dim lngChanges As Changes

        For Each oRecord As DbPcsPosShopifyOrderPickItem In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then
                lstNewRecords.AddLast(oRecord)
            End If
        Next

        ' With an empty filtered array the merge still runs and yields all-zero counts.
        lngChanges = Await BulkMergeAsync(lstNewRecords.ToArray, True, True, False, scConnection, stTransaction)
        Return lngChanges
    End Function

#Disable Warning BC42301 ' Commenti XML in una sessione non sono validi. Il tag '<param>' è duplicato.
    ''' <summary>
    ''' Save the list of records with the open connections.  
    ''' </summary>
    ''' <remarks>Actions are performed in batch, therefore the implementation might limit the maximum number of records depending on the spából
    ''' type</remarks>
    ''' <param name="lstRecords">List of records to save</param>
    ''' <param name="scConnection">Connection to the database opened by the caller</param>
    ''' <param name="stTransaction">Optional transaction, if null no transaction is openned, neither committed or rollbacked</param>
    Public Shared Async Function SyncAsync(ByVal lstRecords As List(Of DbPcsPosShopifyOrderPickItem), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
#Enable Warning BC42301 ' Commenti XML in una sessione non sono validi. Il tag '<param>' è duplicato.
        ' Same whole-table behaviour as Sync: any row whose key is missing from lstRecords is
        ' deleted, and an empty list empties the table.
        Dim lngChanges As Changes

        lngChanges = Await BulkMergeAsync(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
        Return lngChanges
    End Function

    'accetta l'oggetto aperto e lo cancella (la transazione la gestisce il chiamante)
#Disable Warning BC42301 ' Commenti XML in una sessione non sono validi. Il tag '<param>' è duplicato.
    ''' <summary>
    ''' Delete the list of records with the open connections.  
    ''' </summary>
    ''' <remarks>Actions are performed in batch, therefore the implementation might limit the maximum number of records depending on the spából
    ''' type</remarks>
    ''' <param name="lstRecords">List of records to save</param>
    ''' <param name="scConnection">Connection to the database opened by the caller</param>
    ''' <param name="stTransaction">Optional transaction, if null no transaction is openned, neither committed or rollbacked</param>
    Public Shared Async Function DeleteAsync(ByVal lstRecords As List(Of DbPcsPosShopifyOrderPickItem), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
#Enable Warning BC42301 ' Commenti XML in una sessione non sono validi. Il tag '<param>' è duplicato.
        ' Returns the count of rows removed by the joined DELETE, awaited; the records' flags stay
        ' as they were.
        Dim intDeleted As Integer

        intDeleted = Await BulkDeleteAsync(lstRecords.ToArray, scConnection, stTransaction)
        Return intDeleted
    End Function

    ''' <summary>
    ''' Counts of MERGE actions. Total is computed once in the constructor, so changing a field
    ''' afterwards does not update it.
    ''' </summary>
    Public Structure Changes
        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer

        ''' <summary>
        ''' Example: New Changes(3, 2, 1) gives Inserted 3, Updated 2, Deleted 1 and Total 6.
        ''' </summary>
        Public Sub New(ByVal intInserted As Integer, ByVal intUpdated As Integer, ByVal intDeleted As Integer)
            Me.Total = intInserted + intUpdated + intDeleted
            Me.Inserted = intInserted
            Me.Updated = intUpdated
            Me.Deleted = intDeleted
        End Sub

    End Structure

    ''' <summary>
    ''' Runs a fixed sequence: create [#Source], bulk-upload the records, run the MERGE, drop
    ''' [#Source]. Every step uses the same connection, because a # table is visible only to the
    ''' session that created it. The table name is fixed, so a [#Source] already present on the
    ''' connection makes the first step fail.
    ''' </summary>
    Protected Shared Function BulkMerge(ByVal atRecords() As DbPcsPosShopifyOrderPickItem, ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
        Dim lngChanges As Changes
        Dim ex As Exception = Nothing

        ' Creation happens before the Try: if it fails there is no table to drop, and the
        ' exception propagates directly.
        CreateMergeSourceTempTable(scConnection, stTransaction)

        Try
            'carico in blocco i dati nella tabella temporanea
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                lngChanges = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using

        Catch eEx As Exception
            ' The exception is held instead of being rethrown at once, so the Finally block can
            ' tell whether one occurred.
            ex = eEx

        Finally
            'cancello la tabella temporanea solo se non c'è eccezione o non ho transazione
            If ex Is Nothing OrElse stTransaction Is Nothing Then
                ' With no transaction, or after success, the table is dropped here. With a
                ' transaction and an error the drop is skipped; a rollback by the caller also
                ' undoes the CREATE TABLE that ran inside that transaction.
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        ' The captured exception is rethrown only after cleanup, so the flags below are never
        ' reset after a failed merge.
        If ex IsNot Nothing Then Throw ex

        ' Every record sent is marked stored and clean, not only those the MERGE acted on. Matched
        ' records whose flag was 0 were not written, but they end up clean as well.
        For Each drRecord As DbPcsPosShopifyOrderPickItem In atRecords
            drRecord.m_blnIsNew = False
            drRecord.m_blnIsDirty = False
        Next

        Return lngChanges
    End Function

    ''' <summary>
    ''' Follows the same sequence and error handling as BulkMerge. The Finally block calls the
    ''' synchronous DropSourceTempTable because Visual Basic does not allow Await inside a Finally
    ''' block.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(ByVal atRecords() As DbPcsPosShopifyOrderPickItem, ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        Dim lngChanges As Changes
        Dim ex As Exception = Nothing

        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)

        Try
            'carico in blocco i dati nella tabella temporanea
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                lngChanges = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using

        Catch eEx As Exception
            ex = eEx

        Finally
            'cancello la tabella temporanea solo se non c'è eccezione o non ho transazione
            If ex Is Nothing OrElse stTransaction Is Nothing Then
                ' The same drop condition as BulkMerge: skipped only when an error occurred inside
                ' a caller's transaction.
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If ex IsNot Nothing Then Throw ex

        For Each drRecord As DbPcsPosShopifyOrderPickItem In atRecords
            drRecord.m_blnIsNew = False
            drRecord.m_blnIsDirty = False
        Next

        Return lngChanges
    End Function

    ''' <summary>
    ''' Uploads only the records' keys into a one-column [#Source] and deletes the table rows joined
    ''' to them. The create, drop and rethrow pattern matches BulkMerge, and the return value is
    ''' ExecuteNonQuery's count of deleted rows.
    ''' </summary>
    Protected Shared Function BulkDelete(ByVal atRecords() As DbPcsPosShopifyOrderPickItem, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Integer
        Dim intDeleted As Integer
        Dim ex As Exception = Nothing

        'creo la tabella temporanea
        CreateDeleteSourceTempTable(scConnection, stTransaction)

        ' The DataTable, the bulk copy and the DELETE all run inside the Try, so a failure in any
        ' of them still reaches the drop logic in Finally.
        Try
            'carico in blocco i dati nella tabella temporanea
            Using dtRecords As DataTable = CreateBulkDeleteTable()
                Dim drRow As DataRow

                ' One row per record, holding only its key, in array order.
                For Each dbRecord As DbPcsPosShopifyOrderPickItem In atRecords
                    drRow = dtRecords.NewRow
                    dbRecord.SetRowDelete(drRow)
                    dtRecords.Rows.Add(drRow)
                Next

                Using scBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    ' The bulk copy can reach the session temp table only because it is created on
                    ' the caller's connection and transaction.
                    scBulkCopy.DestinationTableName = "#Source"

                    'aggiungo tutti i campi in bulk copy
                    For Each dcColumn As DataColumn In dtRecords.Columns
                        ' Each DataTable column is mapped to the [#Source] column of the same
                        ' name.
                        scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next

                    scBulkCopy.WriteToServer(dtRecords)
                End Using
            End Using

            Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' Rows are removed by a single joined DELETE, so the count covers every matched
                ' row in one statement.
                intDeleted = scDelete.ExecuteNonQuery
            End Using

        Catch eEx As Exception
            ex = eEx

        Finally
            'cancello la tabella temporanea solo se non c'è eccezione o non ho transazione
            If ex Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If ex IsNot Nothing Then Throw ex

        Return intDeleted
    End Function

    ''' <summary>
    ''' Same steps as BulkDelete, with table creation, upload and DELETE awaited; the Finally block
    ''' drops the table synchronously.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(ByVal atRecords() As DbPcsPosShopifyOrderPickItem, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Integer)
        Dim intDeleted As Integer
        Dim ex As Exception = Nothing

        'creo la tabella temporanea
        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

        Try
            'carico in blocco i dati nella tabella temporanea
            Using dtRecords As DataTable = CreateBulkDeleteTable()
                Dim drRow As DataRow

                For Each dbRecord As DbPcsPosShopifyOrderPickItem In atRecords
                    drRow = dtRecords.NewRow
                    dbRecord.SetRowDelete(drRow)
                    dtRecords.Rows.Add(drRow)
                Next

                Using scBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    scBulkCopy.DestinationTableName = "#Source"

                    'aggiungo tutti i campi in bulk copy
                    For Each dcColumn As DataColumn In dtRecords.Columns
                        scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next

                    Await scBulkCopy.WriteToServerAsync(dtRecords)
                End Using
            End Using

            Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                intDeleted = Await scDelete.ExecuteNonQueryAsync
            End Using

        Catch eEx As Exception
            ex = eEx

        Finally
            'cancello la tabella temporanea solo se non c'è eccezione o non ho transazione
            If ex Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If ex IsNot Nothing Then Throw ex

        Return intDeleted
    End Function

    Protected Shared Function ProcessMerge(ByVal atRecords() As DbPcsPosShopifyOrderPickItem, ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        Using drMerge As SqlDataReader = scMerge.ExecuteReader
            Try
                Do While drMerge.Read

                    ' The action is lowercased before comparison, so the match does not depend on
                    ' the case the server returns.
                    Select Case CStr(drMerge(0)).ToLowerInvariant
                        Case "insert"
                            intInserted += 1

                        Case "update"
                            intUpdated += 1

                        Case "delete"
                            intDeleted += 1

                    End Select

                Loop

            Finally
                drMerge.Close()

            End Try
        End Using

        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Same counting as ProcessMerge, with ExecuteReaderAsync and ReadAsync awaited.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(ByVal atRecords() As DbPcsPosShopifyOrderPickItem, ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        Using drMerge As SqlDataReader = Await scMerge.ExecuteReaderAsync
            Try
                Do While Await drMerge.ReadAsync

                    Select Case CStr(drMerge(0)).ToLowerInvariant
                        Case "insert"
                            intInserted += 1

                        Case "update"
                            intUpdated += 1

                        Case "delete"
                            intDeleted += 1

                    End Select

                Loop

            Finally
                drMerge.Close()

            End Try
        End Using

        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Builds one DataRow per record in array order and sends them all to [#Source] in a single
    ''' SqlBulkCopy, where the IDENTITY column numbers them from 0.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords() As DbPcsPosShopifyOrderPickItem, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' creo una tabella in memoria con la stessa struttura della tabella temporanea sql
        Using dtRecords As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow

            ' SetRowMerge writes by column index, so it relies on the column order of
            ' CreateBulkMergeTable.
            For Each dbRecord As DbPcsPosShopifyOrderPickItem In atRecords
                drRow = dtRecords.NewRow
                dbRecord.SetRowMerge(drRow)
                dtRecords.Rows.Add(drRow)
            Next

            'carico in blocco i dati nella tabella temporanea
            Using scBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                ' The bulk copy writes into the session table created by
                ' CreateMergeSourceTempTable on this same connection and transaction.
                scBulkCopy.DestinationTableName = "#Source"

                'aggiungo tutti i campi in bulk copy
                For Each dcColumn As DataColumn In dtRecords.Columns
                    ' Mapping by name lets the DataTable omit [__RecordIndex__], which the server
                    ' fills. Every DataTable column name must therefore exist in [#Source].
                    scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next

                scBulkCopy.WriteToServer(dtRecords)
            End Using
        End Using
    End Sub

    Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords() As DbPcsPosShopifyOrderPickItem, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        ' creo una tabella in memoria con la stessa struttura della tabella temporanea sql
        Using dtRecords As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow

            For Each dbRecord As DbPcsPosShopifyOrderPickItem In atRecords
                drRow = dtRecords.NewRow
                dbRecord.SetRowMerge(drRow)
                dtRecords.Rows.Add(drRow)
            Next

            'carico in blocco i dati nella tabella temporanea
            Using scBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                scBulkCopy.DestinationTableName = "#Source"

                'aggiungo tutti i campi in bulk copy
                For Each dcColumn As DataColumn In dtRecords.Columns
                    scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next

                Await scBulkCopy.WriteToServerAsync(dtRecords)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Column types follow the parameter types of CreateInsert and CreateUpdate: VARCHAR for
    ''' ProductCode, NVARCHAR for notes, BIGINT for the Shopify ID. DECIMAL(29,9) holds up to 20
    ''' digits before the point and 9 after. [__RecordIndex__] is an IDENTITY starting at 0 and
    ''' filled by the server, and the modified flag is NOT NULL, which SetRowMerge satisfies because
    ''' it always writes a Boolean.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        'creo la tabella temporanea
        Dim strQuery As String =
            "CREATE TABLE [#Source] (" &
                "[OrderPickItemID] UNIQUEIDENTIFIER, " &
                "[OrderPickID] UNIQUEIDENTIFIER, " &
                "[OrderPickItemShopifyID] BIGINT, " &
                "[ProductCode] VARCHAR(MAX), " &
                "[OrderPickItemWeightBased] BIT, " &
                "[OrderPickItemQuantity] INT, " &
                "[OrderPickItemWeight] DECIMAL(29,9), " &
                "[OrderPickItemNotes] NVARCHAR(MAX), " &
                "[OrderPickItemTaxable] BIT, " &
                "[OrderPickItemUnitPriceIncTax] DECIMAL(29,9), " &
                "[OrderPickItemUnitPriceTax] DECIMAL(29,9), " &
                "[__RecordIndex__] BIGINT IDENTITY(0, 1), " &
                "[" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] BIT NOT NULL" &
            ")"

        ' The # prefix makes the table private to this session, so concurrent batch calls on
        ' different connections do not collide.
        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT

            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Same table definition as CreateMergeSourceTempTable, created with an awaited command.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        'creo la tabella temporanea
        Dim strQuery As String =
            "CREATE TABLE [#Source] (" &
                "[OrderPickItemID] UNIQUEIDENTIFIER, " &
                "[OrderPickID] UNIQUEIDENTIFIER, " &
                "[OrderPickItemShopifyID] BIGINT, " &
                "[ProductCode] VARCHAR(MAX), " &
                "[OrderPickItemWeightBased] BIT, " &
                "[OrderPickItemQuantity] INT, " &
                "[OrderPickItemWeight] DECIMAL(29,9), " &
                "[OrderPickItemNotes] NVARCHAR(MAX), " &
                "[OrderPickItemTaxable] BIT, " &
                "[OrderPickItemUnitPriceIncTax] DECIMAL(29,9), " &
                "[OrderPickItemUnitPriceTax] DECIMAL(29,9), " &
                "[__RecordIndex__] BIGINT IDENTITY(0, 1), " &
                "[" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] BIT NOT NULL" &
            ")"

        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT

            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' The joined delete needs only the key column. It uses the same [#Source] name as the merge,
    ''' so a merge and a delete cannot overlap on one connection.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        'creo la tabella temporanea
        Dim strQuery As String =
            "CREATE TABLE [#Source] (" &
                "[OrderPickItemID] UNIQUEIDENTIFIER" &
            ")"

        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT

            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        'creo la tabella temporanea
        Dim strQuery As String =
            "CREATE TABLE [#Source] (" &
                "[OrderPickItemID] UNIQUEIDENTIFIER" &
            ")"

        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT

            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Called from each bulk method's Finally block, which decides whether the table should be
    ''' dropped.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        'elimino la tabella temporanea alla fine
        Dim strQuery As String = "DROP TABLE [#Source]"

        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT

            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Same DROP as DropSourceTempTable, sent with an awaited command.
    ''' </summary>
    Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        'elimino la tabella temporanea alla fine
        Dim strQuery As String = "DROP TABLE [#Source]"

        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT

            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Columns are added in the order SetRowMerge writes them, 0 to 11, with no [__RecordIndex__].
    ''' They are named exactly as in [#Source] so the bulk copy's name mappings line up; the name
    ''' passed to DataTable only labels the table.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim dtRecords As New DataTable("PosShopifyOrderPickItems")

        With dtRecords.Columns
            .Add("OrderPickItemID", GetType(Guid))
            .Add("OrderPickID", GetType(Guid))
            .Add("OrderPickItemShopifyID", GetType(Long))
            .Add("ProductCode", GetType(String))
            .Add("OrderPickItemWeightBased", GetType(Boolean))
            .Add("OrderPickItemQuantity", GetType(Integer))
            .Add("OrderPickItemWeight", GetType(Decimal))
            .Add("OrderPickItemNotes", GetType(String))
            .Add("OrderPickItemTaxable", GetType(Boolean))
            .Add("OrderPickItemUnitPriceIncTax", GetType(Decimal))
            .Add("OrderPickItemUnitPriceTax", GetType(Decimal))

            ' Added last so that it sits at index 11, where SetRowMerge writes m_blnIsDirty.
            .Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        End With

        Return dtRecords
    End Function

    ''' <summary>
    ''' A single key column, filled by SetRowDelete at index 0 and mapped by name onto the delete
    ''' [#Source].
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dtRecords As New DataTable("PosShopifyOrderPickItems")

        With dtRecords.Columns
            .Add("OrderPickItemID", GetType(Guid))
        End With

        Return dtRecords
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing when the result has no rows; COUNT(*)
    ''' always yields exactly one row.
    ''' </summary>
    Protected Shared Function LoadFromScalar(ByVal scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar
    End Function

    ''' <summary>
    ''' Same as LoadFromScalar, with ExecuteScalarAsync awaited.
    ''' </summary>
    Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync
    End Function

#Disable Warning BC42301 ' Commenti XML in una sessione non sono validi. Il tag '<returns>' è duplicato.
    ''' <summary>
    ''' Execute the command ad load the first row.
    ''' </summary>
    ''' <param name="scCommand">Command to execute</param>
    ''' <returns>
    ''' The object if found, Nothing if not found.
    ''' </returns>
#Enable Warning BC42301 ' Commenti XML in una sessione non sono validi. Il tag '<returns>' è duplicato.
    ''' <summary>
    ''' Builds the record with the positional constructor, so the command must select columns in
    ''' CreateSelect's order.
    ''' </summary>
    Protected Shared Function LoadFromCommand(ByVal scCommand As SqlCommand) As DbPcsPosShopifyOrderPickItem
        Dim oRecord As DbPcsPosShopifyOrderPickItem = Nothing

        Using drReader As SqlDataReader = scCommand.ExecuteReader
            Try
                ' Only the first row is used; any further rows are left unread when the reader
                ' closes.
                If drReader.Read Then
                    oRecord = New DbPcsPosShopifyOrderPickItem(drReader)
                End If

            Finally
                drReader.Close()
            End Try
        End Using

        Return oRecord
    End Function

    ''' <summary>
    ''' Same as LoadFromCommand, with execution and the single read awaited; it returns Nothing when
    ''' there is no row.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlCommand) As Task(Of DbPcsPosShopifyOrderPickItem)
        Dim oRecord As DbPcsPosShopifyOrderPickItem = Nothing

        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync
            Try
                If Await drReader.ReadAsync Then
                    oRecord = New DbPcsPosShopifyOrderPickItem(drReader)
                End If

            Finally
                drReader.Close()
            End Try
        End Using

        Return oRecord
    End Function

    ''' <summary>
    ''' Converts every row with the positional constructor; a result with no rows gives an empty
    ''' list.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlCommand) As List(Of DbPcsPosShopifyOrderPickItem)
        Dim oRecords As New List(Of DbPcsPosShopifyOrderPickItem)

        Using drReader As SqlDataReader = scCommand.ExecuteReader
            Try
                Do While drReader.Read
                    oRecords.Add(New DbPcsPosShopifyOrderPickItem(drReader))
                Loop

            Finally
                drReader.Close()
            End Try
        End Using

        Return oRecords
    End Function

    ''' <summary>
    ''' Same as LoadFromCommandList, with execution and each read awaited.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlCommand) As Task(Of List(Of DbPcsPosShopifyOrderPickItem))
        Dim oRecords As New List(Of DbPcsPosShopifyOrderPickItem)

        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync
            Try
                Do While Await drReader.ReadAsync
                    oRecords.Add(New DbPcsPosShopifyOrderPickItem(drReader))
                Loop

            Finally
                drReader.Close()
            End Try
        End Using

        Return oRecords
    End Function

    ''' <summary>
    ''' Lets callers pair a typed parameter with a WHERE fragment in one expression, as LoadByID
    ''' does.
    ''' </summary>
    Protected Shared Function CreateParam(ByVal strName As String, ByVal sdtType As SqlDbType, ByVal objValue As Object) As SqlParameter
        Return New SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function

    ''' <summary>
    ''' Builds a COUNT(*) that shares CreateSelect's WHERE handling; the fragments are inserted as
    ''' SQL text, and their values come through aspParams.
    ''' </summary>
    Protected Shared Function CreateCount(ByVal astrWhere() As String, ByVal aspParams() As SqlParameter, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strQuery As String = "SELECT COUNT(*)" & vbCrLf &
            "FROM [PosShopifyOrderPickItems]"
        Dim scCommand As SqlCommand

        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            ' Each fragment is wrapped in parentheses and joined with AND, so a fragment
            ' containing OR keeps its own grouping. Example: {"A = 1", "B = 2 OR C = 3"} gives
            ' WHERE (A = 1) AND (B = 2 OR C = 3).
            strQuery &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If

        scCommand = New SqlCommand(strQuery, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT

        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
            scCommand.Parameters.AddRange(aspParams)
        End If

        Return scCommand
    End Function

    ''' <summary>
    ''' A limit of -1 means no TOP clause.
    ''' </summary>
    Protected Shared Function CreateSelect(ByVal astrWhere() As String, ByVal aspParams() As SqlParameter, ByVal astrSort() As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    Protected Shared Function CreateSelect(ByVal astrWhere() As String, ByVal aspParams() As SqlParameter, ByVal astrSort() As String, ByVal intLimit As Integer, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strQuery As String

        ' Any negative limit means no TOP. A limit of 0 gives TOP (0), which returns no rows, and
        ' 5 gives "SELECT TOP (5) ".
        If intLimit < 0 Then
            strQuery = "SELECT "
        Else
            strQuery = "SELECT TOP (" & intLimit & ") "
        End If

        strQuery &= "[OrderPickItemID], [OrderPickID], [OrderPickItemShopifyID], [ProductCode], [OrderPickItemWeightBased], [OrderPickItemQuantity], [OrderPickItemWeight], [OrderPickItemNotes], [OrderPickItemTaxable], [OrderPickItemUnitPriceIncTax], [OrderPickItemUnitPriceTax]" & vbCrLf &
            "FROM [PosShopifyOrderPickItems]"

        Dim scCommand As SqlCommand

        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strQuery &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If

        If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then
            ' Sort fragments are joined with commas as raw SQL, so each may carry its own ASC or
            ' DESC. Example: {"[ProductCode]", "[OrderPickItemQuantity] DESC"}.
            strQuery &= vbCrLf & "ORDER BY " & String.Join(", ", astrSort)
        End If

        scCommand = New SqlCommand(strQuery, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT

        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
            scCommand.Parameters.AddRange(aspParams)
        End If

        Return scCommand
    End Function

    ''' <summary>
    ''' Parameters are added without values, in column order, so that SetParamsInsert can fill them
    ''' by index.
    ''' </summary>
    Protected Shared Function CreateInsert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strQuery As String
        Dim scCommand As SqlCommand

        strQuery = "INSERT INTO [PosShopifyOrderPickItems] ([OrderPickItemID], [OrderPickID], [OrderPickItemShopifyID], [ProductCode], [OrderPickItemWeightBased], [OrderPickItemQuantity], [OrderPickItemWeight], [OrderPickItemNotes], [OrderPickItemTaxable], [OrderPickItemUnitPriceIncTax], [OrderPickItemUnitPriceTax])" & vbCrLf &
            "VALUES (@OrderPickItemID, @OrderPickID, @OrderPickItemShopifyID, @ProductCode, @OrderPickItemWeightBased, @OrderPickItemQuantity, @OrderPickItemWeight, @OrderPickItemNotes, @OrderPickItemTaxable, @OrderPickItemUnitPriceIncTax, @OrderPickItemUnitPriceTax)"

        ' VarChar and NVarChar parameters are added with no size, so SqlClient takes the size from
        ' each value it is given.
        scCommand = New SqlCommand(strQuery, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@OrderPickItemID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@OrderPickID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@OrderPickItemShopifyID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@OrderPickItemWeightBased", SqlDbType.Bit)
        scCommand.Parameters.Add("@OrderPickItemQuantity", SqlDbType.Int)
        scCommand.Parameters.Add("@OrderPickItemWeight", SqlDbType.Decimal)
        scCommand.Parameters.Add("@OrderPickItemNotes", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@OrderPickItemTaxable", SqlDbType.Bit)
        scCommand.Parameters.Add("@OrderPickItemUnitPriceIncTax", SqlDbType.Decimal)
        scCommand.Parameters.Add("@OrderPickItemUnitPriceTax", SqlDbType.Decimal)

        Return scCommand
    End Function

    ''' <summary>
    ''' The SET list covers all ten non-key columns, so an UPDATE always writes the whole record,
    ''' not only the properties that changed.
    ''' </summary>
    Protected Shared Function CreateUpdate(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strQuery As String
        Dim scCommand As SqlCommand

        strQuery = "UPDATE [PosShopifyOrderPickItems]" & vbCrLf &
            "SET [OrderPickID] = @OrderPickID, [OrderPickItemShopifyID] = @OrderPickItemShopifyID, [ProductCode] = @ProductCode, [OrderPickItemWeightBased] = @OrderPickItemWeightBased, [OrderPickItemQuantity] = @OrderPickItemQuantity, [OrderPickItemWeight] = @OrderPickItemWeight, [OrderPickItemNotes] = @OrderPickItemNotes, [OrderPickItemTaxable] = @OrderPickItemTaxable, [OrderPickItemUnitPriceIncTax] = @OrderPickItemUnitPriceIncTax, [OrderPickItemUnitPriceTax] = @OrderPickItemUnitPriceTax" & vbCrLf &
            "WHERE ([OrderPickItemID] = @OrderPickItemID)"

        ' Parameter 0 is the key, referenced only in the WHERE clause; SetParamsUpdate relies on
        ' this order.
        scCommand = New SqlCommand(strQuery, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@OrderPickItemID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@OrderPickID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@OrderPickItemShopifyID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@OrderPickItemWeightBased", SqlDbType.Bit)
        scCommand.Parameters.Add("@OrderPickItemQuantity", SqlDbType.Int)
        scCommand.Parameters.Add("@OrderPickItemWeight", SqlDbType.Decimal)
        scCommand.Parameters.Add("@OrderPickItemNotes", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@OrderPickItemTaxable", SqlDbType.Bit)
        scCommand.Parameters.Add("@OrderPickItemUnitPriceIncTax", SqlDbType.Decimal)
        scCommand.Parameters.Add("@OrderPickItemUnitPriceTax", SqlDbType.Decimal)

        Return scCommand
    End Function

    ''' <summary>
    ''' The only parameter is the key, filled by SetParamsDelete.
    ''' </summary>
    Protected Shared Function CreateDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strQuery As String
        Dim scCommand As SqlCommand

        strQuery = "DELETE FROM [PosShopifyOrderPickItems]" & vbCrLf &
            "WHERE [OrderPickItemID] = @OrderPickItemID"

        scCommand = New SqlCommand(strQuery, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@OrderPickItemID", SqlDbType.UniqueIdentifier)

        Return scCommand
    End Function

    Protected Shared Function CreateBulkMerge(ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal astrPartitionFields() As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strQuery As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf &
            "MERGE INTO [PosShopifyOrderPickItems] AS d" & vbCrLf &
            "USING [#Source] AS s" & vbCrLf &
            "ON (((d.[OrderPickItemID] IS NOT NULL AND s.[OrderPickItemID] IS NOT NULL AND d.[OrderPickItemID] = s.[OrderPickItemID]) OR (d.[OrderPickItemID] IS NULL AND s.[OrderPickItemID] IS NULL)))" & vbCrLf

        ' Optional equality conditions on the named columns are ANDed after the key match;
        ' BulkMerge and BulkMergeAsync both pass Nothing here.
        If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
            strQuery &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray) & ")" & vbCrLf
        End If

        If blnInsert Then
            strQuery &= "WHEN NOT MATCHED BY TARGET" & vbCrLf
            strQuery &= "    THEN INSERT ([OrderPickItemID], [OrderPickID], [OrderPickItemShopifyID], [ProductCode], [OrderPickItemWeightBased], [OrderPickItemQuantity], [OrderPickItemWeight], [OrderPickItemNotes], [OrderPickItemTaxable], [OrderPickItemUnitPriceIncTax], [OrderPickItemUnitPriceTax])" & vbCrLf
            strQuery &= "    VALUES (s.[OrderPickItemID], s.[OrderPickID], s.[OrderPickItemShopifyID], s.[ProductCode], s.[OrderPickItemWeightBased], s.[OrderPickItemQuantity], s.[OrderPickItemWeight], s.[OrderPickItemNotes], s.[OrderPickItemTaxable], s.[OrderPickItemUnitPriceIncTax], s.[OrderPickItemUnitPriceTax])" & vbCrLf
        End If

        If blnDelete Then
            If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
                ' With partition fields, the delete is limited to target rows whose partition
                ' columns equal parameters named "@" plus the unescaped field name. A caller
                ' passing partition fields must add parameters with those names to the returned
                ' command.
                strQuery &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray) & ")" & vbCrLf
            Else
                ' Without partition fields, every target row absent from [#Source] is deleted,
                ' whatever it holds.
                strQuery &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf
            End If

            'non ci sono record obbligatori altrimenti non ci sono più le condizioni del not matched by source
            strQuery &= "    THEN DELETE" & vbCrLf

        End If

        If blnUpdate Then
            ' Only rows whose [#Source] flag is 1 are updated. Matched rows with flag 0 take no
            ' action and produce no output row, so they are not counted.
            strQuery &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbCrLf
            strQuery &= "    THEN UPDATE SET d.[OrderPickID] = s.[OrderPickID], d.[OrderPickItemShopifyID] = s.[OrderPickItemShopifyID], d.[ProductCode] = s.[ProductCode], d.[OrderPickItemWeightBased] = s.[OrderPickItemWeightBased], d.[OrderPickItemQuantity] = s.[OrderPickItemQuantity], d.[OrderPickItemWeight] = s.[OrderPickItemWeight], d.[OrderPickItemNotes] = s.[OrderPickItemNotes], d.[OrderPickItemTaxable] = s.[OrderPickItemTaxable], d.[OrderPickItemUnitPriceIncTax] = s.[OrderPickItemUnitPriceIncTax], d.[OrderPickItemUnitPriceTax] = s.[OrderPickItemUnitPriceTax]" & vbCrLf
        End If

        ' $action gives the clause taken for each row, and s.[__RecordIndex__] the source row's
        ' number. A deleted target row has no source row, so its index is NULL.
        strQuery &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        ' Returns the collected actions as a result set, which is why the command is run with
        ' ExecuteReader rather than ExecuteNonQuery.
        strQuery &= "SELECT * FROM @Output"

        Return New SqlCommand(strQuery, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    ''' <summary>
    ''' Deletes the table rows whose key appears in [#Source], using the same NULL-aware key match
    ''' as the MERGE; a key with no matching table row deletes nothing.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strQuery As String = "DELETE d" & vbCrLf &
            "FROM [PosShopifyOrderPickItems] d" & vbCrLf &
            "INNER JOIN [#Source] s ON (((d.[OrderPickItemID] IS NOT NULL AND s.[OrderPickItemID] IS NOT NULL AND d.[OrderPickItemID] = s.[OrderPickItemID]) OR (d.[OrderPickItemID] IS NULL AND s.[OrderPickItemID] IS NULL)))"

        Return New SqlCommand(strQuery, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    ''' <summary>
    ''' Wraps a name in brackets and doubles any closing bracket, so the name stays a single
    ''' identifier. Example: "Qty]x" becomes "[Qty]]x]". It is used for the modified flag column and
    ''' for partition field names.
    ''' </summary>
    Protected Shared Function EscapeSqlName(ByVal strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

End Class
