' Maps one row of the PosShopifyOrderPickItems table to an object that raises change notifications
' and stores itself through ADO.NET. Single items load through the SqlDataReader constructor,
' which reads columns by position. They save through Save, which chooses an INSERT or an UPDATE
' from the private new and dirty flags that the constructors and property setters maintain. Lists
' go through BulkMerge or BulkDelete: the items are copied into a DataTable, bulk-copied into a
' session temp table, and applied with one MERGE or one joined DELETE before the temp tables are
' dropped. Every load, save and delete method runs on the caller's open connection and optional
' transaction, and the Async members repeat the same steps with awaited calls.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class PosShopifyOrderPickItem
    Implements INotifyPropertyChanged

#Region " ENUMS & Members "
    ''' <summary>
    ''' CommandTimeout is measured in seconds, so 30 is 30 seconds. It is a shared, writable
    ''' field, and changing it affects every command this class builds afterwards. The SqlBulkCopy
    ''' calls below do not use it and keep their own timeout.
    ''' </summary>
    Public Shared SQLTIMEOUT As Integer = 30

    ''' <summary>
    ''' These eleven backing fields follow the same column order as the reader ordinals in the
    ''' constructor, the insert parameters and the merge row. That shared order is what ties the
    ''' constructor and the SetParams and SetRow methods to the SQL text.
    ''' </summary>
    Private m_gOrderPickItemID As Guid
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
#End Region

#Region "Properties"

    ''' <summary>
    ''' Raised only through RaisePropertyChanged, and only when a setter finds that the new value
    ''' differs from the stored one.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' The key setter raises PropertyChanged but does not set the dirty flag. Changing only the ID
    ''' of a loaded item therefore does not by itself make Save issue an UPDATE. An UPDATE sent for
    ''' other changes uses the current ID in its WHERE clause.
    ''' </summary>
    Public Property OrderPickItemID As Guid
        Get
            Return m_gOrderPickItemID
        End Get
        Set(ByVal value As Guid)
            If Not Object.Equals(m_gOrderPickItemID, value) Then
                m_gOrderPickItemID = value
                RaisePropertyChanged("OrderPickItemID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Object.Equals boxes both values and compares them by value. Assigning a Guid equal to the
    ''' stored one therefore neither marks the item dirty nor raises the event.
    ''' </summary>
    Public Property OrderPickID As Guid
        Get
            Return m_gOrderPickID
        End Get
        Set(ByVal value As Guid)
            If Not Object.Equals(m_gOrderPickID, value) Then
                m_gOrderPickID = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickID")
            End If
        End Set
    End Property

    Public Property OrderPickItemShopifyID As Long
        Get
            Return m_lngOrderPickItemShopifyID
        End Get
        Set(ByVal value As Long)
            If Not Object.Equals(m_lngOrderPickItemShopifyID, value) Then
                m_lngOrderPickItemShopifyID = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickItemShopifyID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Object.Equals treats Nothing and an empty string as different values. Setting ProductCode
    ''' from Nothing to "" counts as a change, marks the item dirty and raises the event.
    ''' </summary>
    Public Property ProductCode As String
        Get
            Return m_strProductCode
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strProductCode, value) Then
                m_strProductCode = value
                m_blnIsDirty = True
                RaisePropertyChanged("ProductCode")
            End If
        End Set
    End Property

    Public Property OrderPickItemWeightBased As Boolean
        Get
            Return m_blnOrderPickItemWeightBased
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(m_blnOrderPickItemWeightBased, value) Then
                m_blnOrderPickItemWeightBased = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickItemWeightBased")
            End If
        End Set
    End Property

    Public Property OrderPickItemQuantity As Integer
        Get
            Return m_intOrderPickItemQuantity
        End Get
        Set(ByVal value As Integer)
            If Not Object.Equals(m_intOrderPickItemQuantity, value) Then
                m_intOrderPickItemQuantity = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickItemQuantity")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal equality compares numeric value and ignores scale. Setting 2.50D when 2.5D is stored
    ''' is not a change, so no dirty flag and no event.
    ''' </summary>
    Public Property OrderPickItemWeight As Decimal
        Get
            Return m_decOrderPickItemWeight
        End Get
        Set(ByVal value As Decimal)
            If Not Object.Equals(m_decOrderPickItemWeight, value) Then
                m_decOrderPickItemWeight = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickItemWeight")
            End If
        End Set
    End Property

    Public Property OrderPickItemNotes As String
        Get
            Return m_strOrderPickItemNotes
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strOrderPickItemNotes, value) Then
                m_strOrderPickItemNotes = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickItemNotes")
            End If
        End Set
    End Property

    Public Property OrderPickItemTaxable As Boolean
        Get
            Return m_blnOrderPickItemTaxable
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(m_blnOrderPickItemTaxable, value) Then
                m_blnOrderPickItemTaxable = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickItemTaxable")
            End If
        End Set
    End Property

    Public Property OrderPickItemUnitPriceIncTax As Decimal
        Get
            Return m_decOrderPickItemUnitPriceIncTax
        End Get
        Set(ByVal value As Decimal)
            If Not Object.Equals(m_decOrderPickItemUnitPriceIncTax, value) Then
                m_decOrderPickItemUnitPriceIncTax = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickItemUnitPriceIncTax")
            End If
        End Set
    End Property

    Public Property OrderPickItemUnitPriceTax As Decimal
        Get
            Return m_decOrderPickItemUnitPriceTax
        End Get
        Set(ByVal value As Decimal)
            If Not Object.Equals(m_decOrderPickItemUnitPriceTax, value) Then
                m_decOrderPickItemUnitPriceTax = value
                m_blnIsDirty = True
                RaisePropertyChanged("OrderPickItemUnitPriceTax")
            End If
        End Set
    End Property

#End Region

#Region "Constructors"
    ''' <summary>
    ''' A new item gets a fresh random Guid as its key and is flagged new. Its first Save inserts
    ''' it, and Delete does nothing until that insert has happened. The other fields keep their
    ''' defaults: Guid.Empty for OrderPickID, zero for the numbers, False for the booleans and
    ''' Nothing for the two strings.
    ''' </summary>
    Public Sub New()
        m_gOrderPickItemID = Guid.NewGuid
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Builds an item from the reader's current row using ordinals 0 to 10, so every SELECT that
    ''' feeds it must list the columns in exactly the field order. Both flags stay False, so the
    ''' item counts as stored and unchanged, and Save sends nothing until a setter marks it dirty.
    ''' Each CType needs a non-NULL value; a DBNull in any column makes the conversion throw.
    ''' </summary>
    Protected Sub New(ByVal drReader As SqlDataReader)
        m_gOrderPickItemID = CType(drReader(0), Guid)
        m_gOrderPickID = CType(drReader(1), Guid)
        m_lngOrderPickItemShopifyID = CType(drReader(2), Long)
        m_strProductCode = CType(drReader(3), String)
        m_blnOrderPickItemWeightBased = CType(drReader(4), Boolean)
        m_intOrderPickItemQuantity = CType(drReader(5), Integer)
        m_decOrderPickItemWeight = CType(drReader(6), Decimal)
        m_strOrderPickItemNotes = CType(drReader(7), String)
        m_blnOrderPickItemTaxable = CType(drReader(8), Boolean)
        m_decOrderPickItemUnitPriceIncTax = CType(drReader(9), Decimal)
        m_decOrderPickItemUnitPriceTax = CType(drReader(10), Decimal)
    End Sub
#End Region

#Region " IsNew & IsDirty "
    ''' <summary>
    ''' IsNew is True only for items made by the parameterless constructor, and stays True until a
    ''' Save or SaveAsync succeeds. IsDirty is set by every setter except the key's and cleared by
    ''' the single-item saves. The list Save methods read both flags on other instances, which
    ''' Private access allows inside the class.
    ''' </summary>
    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

#End Region

#Region " RaisePropertyChanged "
    ''' <summary>
    ''' Passes the property name as a literal string. Renaming a property without changing its
    ''' string sends listeners a name that no longer exists.
    ''' </summary>
    Private Sub RaisePropertyChanged(ByVal strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

#End Region

#Region " SetParamsInsert "
    ''' <summary>
    ''' Binds values by index, so index n must match the nth parameter added in CreateInsert, which
    ''' follows the INSERT column order. Reordering one side without the other writes values into
    ''' the wrong columns or fails on a type conversion.
    ''' </summary>
    Private Sub SetParamsInsert(ByVal scCommand As SqlCommand)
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

#End Region

#Region " SetParamsUpdate "
    Private Sub SetParamsUpdate(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gOrderPickID
        scCommand.Parameters(1).Value = m_lngOrderPickItemShopifyID
        scCommand.Parameters(2).Value = m_strProductCode
        scCommand.Parameters(3).Value = m_blnOrderPickItemWeightBased
        scCommand.Parameters(4).Value = m_intOrderPickItemQuantity
        scCommand.Parameters(5).Value = m_decOrderPickItemWeight
        scCommand.Parameters(6).Value = m_strOrderPickItemNotes
        scCommand.Parameters(7).Value = m_blnOrderPickItemTaxable
        scCommand.Parameters(8).Value = m_decOrderPickItemUnitPriceIncTax
        scCommand.Parameters(9).Value = m_decOrderPickItemUnitPriceTax
        scCommand.Parameters(10).Value = m_gOrderPickItemID
    End Sub

#End Region

#Region " SetParamsDelete "
    Private Sub SetParamsDelete(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gOrderPickItemID
    End Sub

#End Region

#Region " SetRowMerge "
    ''' <summary>
    ''' Fills a row made by CreateBulkMergeTable in its column order. The row has no __RecordIndex__
    ''' column, because the #Source IDENTITY fills that value on the server.
    ''' </summary>
    Private Sub SetRowMerge(ByVal drRow As DataRow)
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
    End Sub

#End Region

#Region " SetRowDelete "
    ''' <summary>
    ''' Fills the single key column of a row made by CreateBulkDeleteTable.
    ''' </summary>
    Private Sub SetRowDelete(ByVal drRow As DataRow)
        drRow(0) = m_gOrderPickItemID
    End Sub

#End Region

#Region " LoadAll "
    ''' <summary>
    ''' Reads every row of the table with no filter or ORDER BY, so list order is whatever the
    ''' server returns, and an empty table gives an empty list. If a local transaction is open on
    ''' the connection, the caller must pass it here, because SqlClient rejects commands that omit
    ''' the pending transaction.
    ''' </summary>
    Public Shared Function LoadAll(ByVal scConnection As SqlConnection,
                                   Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of PosShopifyOrderPickItem)
        Dim lstResults As List(Of PosShopifyOrderPickItem)
        Dim strSQL As String

        lstResults = New List(Of PosShopifyOrderPickItem)
        strSQL = "SELECT [OrderPickItemID], [OrderPickID], [OrderPickItemShopifyID], [ProductCode], [OrderPickItemWeightBased], [OrderPickItemQuantity], [OrderPickItemWeight], [OrderPickItemNotes], [OrderPickItemTaxable], [OrderPickItemUnitPriceIncTax], [OrderPickItemUnitPriceTax]" & vbNewLine &
                 "FROM [PosShopifyOrderPickItems]"
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            With scCommand
                .CommandTimeout = SQLTIMEOUT
                ' If reading fails part way, the exception propagates and the partly filled list
                ' is discarded. The reader is closed by the Finally and the Using either way.
                Using drReader As SqlDataReader = .ExecuteReader
                    With drReader
                        Try
                            While .Read
                                lstResults.Add(New PosShopifyOrderPickItem(drReader))
                            End While
                        Finally
                            .Close()
                        End Try
                    End With
                End Using
            End With
        End Using

        Return lstResults
    End Function

#End Region

#Region " LoadByID "
    ''' <summary>
    ''' Returns Nothing when no row has the given key. Only the first row read is used, so if the
    ''' key matched more rows, the others would be ignored.
    ''' </summary>
    Public Shared Function LoadByID(ByVal gOrderPickItemID As Guid,
                                    ByVal scConnection As SqlConnection,
                                    Optional ByVal stTransaction As SqlTransaction = Nothing) As PosShopifyOrderPickItem
        Dim rPosShopifyOrderPickItem As PosShopifyOrderPickItem
        Dim strSQL As String

        rPosShopifyOrderPickItem = Nothing
        strSQL = "SELECT [OrderPickItemID], [OrderPickID], [OrderPickItemShopifyID], [ProductCode], [OrderPickItemWeightBased], [OrderPickItemQuantity], [OrderPickItemWeight], [OrderPickItemNotes], [OrderPickItemTaxable], [OrderPickItemUnitPriceIncTax], [OrderPickItemUnitPriceTax]" & vbNewLine &
                 "FROM [PosShopifyOrderPickItems]" & vbNewLine &
                 "WHERE [OrderPickItemID] = @OrderPickItemID"
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            With scCommand
                .CommandTimeout = SQLTIMEOUT
                .Parameters.Add("@OrderPickItemID", SqlDbType.UniqueIdentifier).Value = gOrderPickItemID
                Using drReader As SqlDataReader = .ExecuteReader
                    With drReader
                        Try
                            If .Read Then rPosShopifyOrderPickItem = New PosShopifyOrderPickItem(drReader)
                        Finally
                            .Close()
                        End Try
                    End With
                End Using
            End With
        End Using

        Return rPosShopifyOrderPickItem
    End Function

#End Region

#Region " Save "
    ''' <summary>
    ''' Chooses one statement from the flags. A new item gets an INSERT even if no setter was
    ''' called; otherwise a dirty item gets an UPDATE; otherwise nothing is sent. The flags are
    ''' cleared only after ExecuteNonQuery returns. If the statement throws, the item keeps its
    ''' state, so calling Save again sends the same statement.
    ''' </summary>
    Public Sub Save(ByVal scConnection As SqlConnection,
                    Optional ByVal stTransaction As SqlTransaction = Nothing)
        If m_blnIsNew Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                With scCommand
                    SetParamsInsert(scCommand)
                    .ExecuteNonQuery()
                    m_blnIsNew = False
                    m_blnIsDirty = False
                End With
            End Using
        ElseIf m_blnIsDirty Then
            Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
                With scCommand
                    SetParamsUpdate(scCommand)
                    .ExecuteNonQuery()
                    m_blnIsNew = False
                    m_blnIsDirty = False
                End With
            End Using
        End If
    End Sub

#End Region

#Region " Delete "
    ''' <summary>
    ''' Skips the DELETE for an item that was never saved, because no row can exist for it yet. The
    ''' flags are left as they are after the delete.
    ''' </summary>
    Public Sub Delete(ByVal scConnection As SqlConnection,
                       Optional ByVal stTransaction As SqlTransaction = Nothing)
        If Not m_blnIsNew Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                With scCommand
                    SetParamsDelete(scCommand)
                    .ExecuteNonQuery()
                End With
            End Using
        End If
    End Sub

#End Region

#Region " Save List "
    ''' <summary>
    ''' Merges only new or dirty items, with insert and update enabled and delete disabled, so table
    ''' rows missing from the list are kept. For example, a list of five items where two were loaded
    ''' and never changed sends three rows to the merge. If no item qualifies, the temp tables are
    ''' still created and dropped and the MERGE runs against an empty source.
    ''' </summary>
    Public Shared Function Save(ByVal lstRecords As List(Of PosShopifyOrderPickItem),
                                 ByVal scConnection As SqlConnection,
                                 Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Dim lnkRecords As LinkedList(Of PosShopifyOrderPickItem)
        Dim lngResult As Integer

        'Only save records that are new or dirty
        lnkRecords = New LinkedList(Of PosShopifyOrderPickItem)
        For Each rPosShopifyOrderPickItem As PosShopifyOrderPickItem In lstRecords
            If rPosShopifyOrderPickItem.m_blnIsNew OrElse rPosShopifyOrderPickItem.m_blnIsDirty Then lnkRecords.AddLast(rPosShopifyOrderPickItem)
        Next

        'Merge the records
        lngResult = BulkMerge(lnkRecords.ToArray, True, True, False, scConnection, stTransaction)

        Return lngResult
    End Function

#End Region

#Region " Sync List "
    ''' <summary>
    ''' Sends every item whatever its flags, with all three merge actions on. Matching keys are
    ''' updated, new keys are inserted, and any table row whose key is not in the list is deleted.
    ''' The MERGE has no filter on OrderPickID, so this covers the whole table: an empty list
    ''' deletes every row of PosShopifyOrderPickItems.
    ''' </summary>
    Public Shared Function Sync(ByVal lstRecords As List(Of PosShopifyOrderPickItem),
                                 ByVal scConnection As SqlConnection,
                                 Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Dim lngResult As Integer

        'Merge the records
        lngResult = BulkMerge(lstRecords.ToArray, True, True, True, scConnection, stTransaction)

        Return lngResult
    End Function

#End Region

#Region " Delete List "
    ''' <summary>
    ''' Deletes by key for every item, whatever its flags. Keys with no table row are ignored by the
    ''' join, and the returned count is what ExecuteNonQuery reports for the DELETE.
    ''' </summary>
    Public Shared Function Delete(ByVal lstRecords As List(Of PosShopifyOrderPickItem),
                                   ByVal scConnection As SqlConnection,
                                   Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Dim lngResult As Integer

        'delete records
        lngResult = BulkDelete(lstRecords.ToArray, scConnection, stTransaction)

        Return lngResult
    End Function

#End Region

#Region " Bulk Merge "
    ''' <summary>
    ''' Runs in a fixed order: create #Source, create #Output, fill a DataTable from the items,
    ''' bulk-copy it into #Source, run the MERGE built from the three flags, then drop #Output and
    ''' #Source in Finally blocks. Local temp tables belong to the session. All steps must therefore
    ''' use the same open connection and transaction so that SqlBulkCopy and the MERGE can see
    ''' #Source. The nesting mirrors creation order, so each table is dropped only if its CREATE
    ''' succeeded, and still dropped when a later step throws.
    ''' </summary>
    Private Shared Function BulkMerge(ByVal atRecords() As PosShopifyOrderPickItem,
                                      ByVal blnInsert As Boolean,
                                      ByVal blnUpdate As Boolean,
                                      ByVal blnDelete As Boolean,
                                      ByVal scConnection As SqlConnection,
                                      ByVal stTransaction As SqlTransaction) As Integer
        Dim dtSource As DataTable
        Dim drNew As DataRow
        Dim strSQL As String
        Dim lngResult As Integer

        'Create temp table
        strSQL = "CREATE TABLE [#Source] " &
                 "([OrderPickItemID] UNIQUEIDENTIFIER, " &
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
                  "[__RecordIndex__] BIGINT IDENTITY(0, 1))"
        ' Runs before the outer Try, so a failed CREATE skips the DROP instead of raising a second
        ' error about a missing table. __RecordIndex__ is an IDENTITY starting at 0 and stepping
        ' by 1, so the server numbers rows 0, 1, 2 and so on as they are inserted. DECIMAL(29,9)
        ' allows 20 digits before the point and 9 after it.
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using

        Try
            'Create temp output table
            strSQL = "CREATE TABLE [#Output] " &
                     "([__RecordIndex__] BIGINT)"
            ' #Output holds one BIGINT per row reported by the MERGE's OUTPUT clause. It must
            ' exist before CreateBulkMerge's command runs, because OUTPUT INTO requires an
            ' existing table.
            Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.CommandTimeout = SQLTIMEOUT
                scCommand.ExecuteNonQuery()
            End Using

            Try
                'Fill data table
                dtSource = CreateBulkMergeTable()
                ' Everything from the fill to the merge sits inside this Try so that the DataTable
                ' is disposed even when the copy or the MERGE throws.
                Try
                    For Each rPosShopifyOrderPickItem As PosShopifyOrderPickItem In atRecords
                        drNew = dtSource.NewRow
                        rPosShopifyOrderPickItem.SetRowMerge(drNew)
                        dtSource.Rows.Add(drNew)
                    Next

                    ' Uses the caller's connection and transaction, so the copied rows belong to
                    ' the same session as #Source and roll back with the transaction.
                    Using sbc As SqlBulkCopy = New SqlBulkCopy(scConnection,
                                                               SqlBulkCopyOptions.Default,
                                                               stTransaction)
                        sbc.DestinationTableName = "#Source"
                        For Each dcColumn As DataColumn In dtSource.Columns
                            ' Mappings pair columns by name, so the DataTable's column order need
                            ' not match #Source. The unmapped __RecordIndex__ column is left for
                            ' the IDENTITY to fill.
                            sbc.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                        Next
                        sbc.WriteToServer(dtSource)
                    End Using

                    'Merge the records
                    Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, scConnection, stTransaction)
                        ' The MERGE and the SELECT that follows it run as one batch. lngResult
                        ' takes whatever row count ExecuteNonQuery reports, and that becomes the
                        ' function's return value.
                        lngResult = scMerge.ExecuteNonQuery()
                    End Using

                Finally
                    dtSource.Dispose()
                End Try
            Finally
                'Drop temp output table
                strSQL = "DROP TABLE [#Output]"
                ' Drops #Output before #Source, the reverse of creation. It runs whether the fill,
                ' the copy or the merge succeeded, so a failed merge does not leave #Output behind
                ' in the session.
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = SQLTIMEOUT
                    scCommand.ExecuteNonQuery()
                End Using
            End Try
        Finally
            'Drop temp table
            strSQL = "DROP TABLE [#Source]"
            ' Outermost cleanup, reached whether or not #Output was created, so #Source is dropped
            ' after any failure that follows its own CREATE.
            Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.CommandTimeout = SQLTIMEOUT
                scCommand.ExecuteNonQuery()
            End Using
        End Try

        Return lngResult
    End Function

#End Region

#Region " Bulk Delete "
    ''' <summary>
    ''' Same shape as BulkMerge, but #Source holds only keys and there is no output table. The
    ''' copied keys are applied by the joined DELETE from CreateBulkDelete, and the temp table is
    ''' dropped in the Finally.
    ''' </summary>
    Private Shared Function BulkDelete(ByVal atRecords() As PosShopifyOrderPickItem,
                                       ByVal scConnection As SqlConnection,
                                       ByVal stTransaction As SqlTransaction) As Integer
        Dim dtSource As DataTable
        Dim drNew As DataRow
        Dim strSQL As String
        Dim lngResult As Integer

        'Create temp table
        strSQL = "CREATE TABLE [#Source] " &
                 "([OrderPickItemID] UNIQUEIDENTIFIER)"
        ' Runs before the Try so that the DROP in the Finally executes only when this CREATE
        ' succeeded.
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using

        Try
            'Fill data table
            dtSource = CreateBulkDeleteTable()
            Try
                For Each rPosShopifyOrderPickItem As PosShopifyOrderPickItem In atRecords
                    drNew = dtSource.NewRow
                    rPosShopifyOrderPickItem.SetRowDelete(drNew)
                    dtSource.Rows.Add(drNew)
                Next

                Using sbc As SqlBulkCopy = New SqlBulkCopy(scConnection,
                                                           SqlBulkCopyOptions.Default,
                                                           stTransaction)
                    sbc.DestinationTableName = "#Source"
                    For Each dcColumn As DataColumn In dtSource.Columns
                        sbc.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next
                    ' All key rows go to #Source in one call. It must finish before the DELETE
                    ' runs, because the join reads #Source.
                    sbc.WriteToServer(dtSource)
                End Using

                'Merge the records
                Using scMerge As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                    ' The returned count is what ExecuteNonQuery reports for the joined DELETE.
                    lngResult = scMerge.ExecuteNonQuery
                End Using

            Finally
                dtSource.Dispose()
            End Try

        Finally
            'Drop temp table
            strSQL = "DROP TABLE [#Source]"
            ' Runs even if the copy or the DELETE throws, so #Source does not stay in the session
            ' after a failure.
            Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.CommandTimeout = SQLTIMEOUT
                scCommand.ExecuteNonQuery()
            End Using
        End Try

        Return lngResult
    End Function

#End Region

#Region " Create Bulk Merge Table "
    ''' <summary>
    ''' Column names here must equal the #Source column names, because the bulk copy maps columns by
    ''' name. The DataTable's own name plays no part in the copy, since the destination is set to
    ''' #Source.
    ''' </summary>
    Private Shared Function CreateBulkMergeTable() As DataTable
        Dim dtSource As DataTable

        dtSource = New DataTable("PosShopifyOrderPickItems")
        With dtSource.Columns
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
        End With

        Return dtSource
    End Function

#End Region

#Region " Create Bulk Delete Table "
    ''' <summary>
    ''' Its single column name must match the #Source column that BulkDelete creates and maps by
    ''' name.
    ''' </summary>
    Private Shared Function CreateBulkDeleteTable() As DataTable
        Dim dtSource As DataTable

        dtSource = New DataTable("PosShopifyOrderPickItems")
        With dtSource.Columns
            .Add("OrderPickItemID", GetType(Guid))
        End With

        Return dtSource
    End Function

#End Region

#Region " Create Insert Command "
    ''' <summary>
    ''' Returns an unexecuted command with eleven typed parameters and no values; SetParamsInsert
    ''' fills them by index. The VarChar and NVarChar parameters have no size set, so SqlClient
    ''' infers each length from the value bound. The caller owns the returned command and disposes
    ''' it with Using.
    ''' </summary>
    Private Shared Function CreateInsert(ByVal scConnection As SqlConnection,
                                         ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim scCommand As SqlCommand
        Dim strSQL As String

        strSQL = "INSERT INTO [PosShopifyOrderPickItems] ([OrderPickItemID], [OrderPickID], [OrderPickItemShopifyID], [ProductCode], [OrderPickItemWeightBased], [OrderPickItemQuantity], [OrderPickItemWeight], [OrderPickItemNotes], [OrderPickItemTaxable], [OrderPickItemUnitPriceIncTax], [OrderPickItemUnitPriceTax])" & vbNewLine &
                 "VALUES (@OrderPickItemID, @OrderPickID, @OrderPickItemShopifyID, @ProductCode, @OrderPickItemWeightBased, @OrderPickItemQuantity, @OrderPickItemWeight, @OrderPickItemNotes, @OrderPickItemTaxable, @OrderPickItemUnitPriceIncTax, @OrderPickItemUnitPriceTax)"
        scCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        With scCommand
            .CommandTimeout = SQLTIMEOUT
            With .Parameters
                .Add("@OrderPickItemID", SqlDbType.UniqueIdentifier)
                .Add("@OrderPickID", SqlDbType.UniqueIdentifier)
                .Add("@OrderPickItemShopifyID", SqlDbType.BigInt)
                .Add("@ProductCode", SqlDbType.VarChar)
                .Add("@OrderPickItemWeightBased", SqlDbType.Bit)
                .Add("@OrderPickItemQuantity", SqlDbType.Int)
                .Add("@OrderPickItemWeight", SqlDbType.Decimal)
                .Add("@OrderPickItemNotes", SqlDbType.NVarChar)
                .Add("@OrderPickItemTaxable", SqlDbType.Bit)
                .Add("@OrderPickItemUnitPriceIncTax", SqlDbType.Decimal)
                .Add("@OrderPickItemUnitPriceTax", SqlDbType.Decimal)
            End With
        End With

        Return scCommand
    End Function

#End Region

#Region " Create Update Command "
    Private Shared Function CreateUpdate(ByVal scConnection As SqlConnection,
                                         ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim scCommand As SqlCommand
        Dim strSQL As String

        strSQL = "UPDATE [PosShopifyOrderPickItems]" & vbNewLine &
                 "SET [OrderPickID] = @OrderPickID, [OrderPickItemShopifyID] = @OrderPickItemShopifyID, [ProductCode] = @ProductCode, [OrderPickItemWeightBased] = @OrderPickItemWeightBased, [OrderPickItemQuantity] = @OrderPickItemQuantity, [OrderPickItemWeight] = @OrderPickItemWeight, [OrderPickItemNotes] = @OrderPickItemNotes, [OrderPickItemTaxable] = @OrderPickItemTaxable, [OrderPickItemUnitPriceIncTax] = @OrderPickItemUnitPriceIncTax, [OrderPickItemUnitPriceTax] = @OrderPickItemUnitPriceTax" & vbNewLine &
                 "WHERE [OrderPickItemID] = @OrderPickItemID"
        scCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        With scCommand
            .CommandTimeout = SQLTIMEOUT
            With .Parameters
                .Add("@OrderPickID", SqlDbType.UniqueIdentifier)
                .Add("@OrderPickItemShopifyID", SqlDbType.BigInt)
                .Add("@ProductCode", SqlDbType.VarChar)
                .Add("@OrderPickItemWeightBased", SqlDbType.Bit)
                .Add("@OrderPickItemQuantity", SqlDbType.Int)
                .Add("@OrderPickItemWeight", SqlDbType.Decimal)
                .Add("@OrderPickItemNotes", SqlDbType.NVarChar)
                .Add("@OrderPickItemTaxable", SqlDbType.Bit)
                .Add("@OrderPickItemUnitPriceIncTax", SqlDbType.Decimal)
                .Add("@OrderPickItemUnitPriceTax", SqlDbType.Decimal)
                .Add("@OrderPickItemID", SqlDbType.UniqueIdentifier)
            End With
        End With

        Return scCommand
    End Function

#End Region

#Region " Create Delete Transaction "
    ''' <summary>
    ''' One key parameter, filled by SetParamsDelete; the caller disposes the command.
    ''' </summary>
    Private Shared Function CreateDelete(ByVal scConnection As SqlConnection,
                                         ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim scCommand As SqlCommand
        Dim strSQL As String

        strSQL = "DELETE FROM [PosShopifyOrderPickItems]" & vbNewLine &
                 "WHERE [OrderPickItemID] = @OrderPickItemID"
        scCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        With scCommand
            .CommandTimeout = SQLTIMEOUT
            With .Parameters
                .Add("@OrderPickItemID", SqlDbType.UniqueIdentifier)
            End With
        End With

        Return scCommand
    End Function

#End Region

#Region " Create Bulk Merge Command "
    ''' <summary>
    ''' Builds the MERGE text from the three flags. A source row whose key already exists updates
    ''' the ten other columns, and a key not in the table is inserted with all eleven. MERGE needs
    ''' at least one WHEN clause; the callers shown here always pass True for insert and update.
    ''' </summary>
    Private Shared Function CreateBulkMerge(ByVal blnInsert As Boolean,
                                            ByVal blnUpdate As Boolean,
                                            ByVal blnDelete As Boolean,
                                            ByVal scConnection As SqlConnection,
                                            ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim scCommand As SqlCommand
        Dim strSQL As String

        ' The ON clause matches on the key alone. SQL Server raises an error when two source rows
        ' match the same target row under the update or delete clause, so duplicate keys in the
        ' list fail the whole MERGE.
        strSQL = "MERGE INTO [PosShopifyOrderPickItems] AS d" & vbNewLine &
                 "USING [#Source] AS s" & vbNewLine &
                 "ON d.[OrderPickItemID] = s.[OrderPickItemID]" & vbNewLine

        'Insert New Records
        If blnInsert Then strSQL &= "WHEN NOT MATCHED BY TARGET THEN INSERT ([OrderPickItemID], [OrderPickID], [OrderPickItemShopifyID], [ProductCode], [OrderPickItemWeightBased], [OrderPickItemQuantity], [OrderPickItemWeight], [OrderPickItemNotes], [OrderPickItemTaxable], [OrderPickItemUnitPriceIncTax], [OrderPickItemUnitPriceTax]) VALUES (s.[OrderPickItemID], s.[OrderPickID], s.[OrderPickItemShopifyID], s.[ProductCode], s.[OrderPickItemWeightBased], s.[OrderPickItemQuantity], s.[OrderPickItemWeight], s.[OrderPickItemNotes], s.[OrderPickItemTaxable], s.[OrderPickItemUnitPriceIncTax], s.[OrderPickItemUnitPriceTax])" & vbNewLine

        'Delete Unmatched Records
        If blnDelete Then strSQL &= "WHEN NOT MATCHED BY SOURCE THEN DELETE" & vbNewLine

        'Update Existing Records
        If blnUpdate Then strSQL &= "WHEN MATCHED THEN UPDATE SET d.[OrderPickID] = s.[OrderPickID], d.[OrderPickItemShopifyID] = s.[OrderPickItemShopifyID], d.[ProductCode] = s.[ProductCode], d.[OrderPickItemWeightBased] = s.[OrderPickItemWeightBased], d.[OrderPickItemQuantity] = s.[OrderPickItemQuantity], d.[OrderPickItemWeight] = s.[OrderPickItemWeight], d.[OrderPickItemNotes] = s.[OrderPickItemNotes], d.[OrderPickItemTaxable] = s.[OrderPickItemTaxable], d.[OrderPickItemUnitPriceIncTax] = s.[OrderPickItemUnitPriceIncTax], d.[OrderPickItemUnitPriceTax] = s.[OrderPickItemUnitPriceTax]" & vbNewLine

        ' OUTPUT writes s.__RecordIndex__ for each row the MERGE inserts, updates or deletes. A
        ' row removed by NOT MATCHED BY SOURCE has no source row, so NULL is written for it. The
        ' semicolon is required because T-SQL must terminate a MERGE statement, and it also
        ' separates the SELECT that follows.
        strSQL &= "OUTPUT s.[__RecordIndex__] INTO [#Output];" & vbNewLine
        strSQL &= "SELECT * FROM [#Output]"
        scCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT

        Return scCommand
    End Function

#End Region

#Region " Create Bulk Delete Command "
    ''' <summary>
    ''' Removes each table row whose key appears in #Source. A key listed twice still removes its
    ''' row only once, and keys with no matching row are ignored.
    ''' </summary>
    Private Shared Function CreateBulkDelete(ByVal scConnection As SqlConnection,
                                             ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim scCommand As SqlCommand
        Dim strSQL As String

        strSQL = "DELETE d" & vbNewLine &
                 "FROM [PosShopifyOrderPickItems] d" & vbNewLine &
                 "INNER JOIN [#Source] s ON d.[OrderPickItemID] = s.[OrderPickItemID]"
        scCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT

        Return scCommand
    End Function

#End Region

#Region " LoadByOrderPickID "
    ''' <summary>
    ''' Returns every item belonging to one OrderPickID, in whatever order the server sends them, or
    ''' an empty list when there are none. The same transaction rule as LoadAll applies.
    ''' </summary>
    Public Shared Function LoadByOrderPickID(ByVal gOrderPickID As Guid,
                                             ByVal scConnection As SqlConnection,
                                             Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of PosShopifyOrderPickItem)
        Dim lstResults As List(Of PosShopifyOrderPickItem)
        Dim strSQL As String

        lstResults = New List(Of PosShopifyOrderPickItem)
        strSQL = "SELECT [OrderPickItemID], [OrderPickID], [OrderPickItemShopifyID], [ProductCode], [OrderPickItemWeightBased], [OrderPickItemQuantity], [OrderPickItemWeight], [OrderPickItemNotes], [OrderPickItemTaxable], [OrderPickItemUnitPriceIncTax], [OrderPickItemUnitPriceTax]" & vbNewLine &
                 "FROM [PosShopifyOrderPickItems]" & vbNewLine &
                 "WHERE [OrderPickID] = @OrderPickID"
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            With scCommand
                .CommandTimeout = SQLTIMEOUT
                .Parameters.Add("@OrderPickID", SqlDbType.UniqueIdentifier).Value = gOrderPickID
                Using drReader As SqlDataReader = .ExecuteReader
                    With drReader
                        Try
                            While .Read
                                lstResults.Add(New PosShopifyOrderPickItem(drReader))
                            End While
                        Finally
                            .Close()
                        End Try
                    End With
                End Using
            End With
        End Using

        Return lstResults
    End Function

#End Region

#Region "Async Functions"

#Region "LoadAll"
    ''' <summary>
    ''' Same query and mapping as LoadAll, with the execute and each row advance awaited. The
    ''' constructor still reads the current row synchronously.
    ''' </summary>
    Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlConnection,
                                       Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of PosShopifyOrderPickItem))
        Dim lstResults As List(Of PosShopifyOrderPickItem)
        Dim strSQL As String

        lstResults = New List(Of PosShopifyOrderPickItem)
        strSQL = "SELECT [OrderPickItemID], [OrderPickID], [OrderPickItemShopifyID], [ProductCode], [OrderPickItemWeightBased], [OrderPickItemQuantity], [OrderPickItemWeight], [OrderPickItemNotes], [OrderPickItemTaxable], [OrderPickItemUnitPriceIncTax], [OrderPickItemUnitPriceTax]" & vbNewLine &
                 "FROM [PosShopifyOrderPickItems]"
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            With scCommand
                .CommandTimeout = SQLTIMEOUT
                Using drReader As SqlDataReader = Await .ExecuteReaderAsync
                    With drReader
                        Try
                            While Await .ReadAsync
                                lstResults.Add(New PosShopifyOrderPickItem(drReader))
                            End While
                        Finally
                            .Close()
                        End Try
                    End With
                End Using
            End With
        End Using

        Return lstResults
    End Function

#End Region

#Region "LoadByID"
    ''' <summary>
    ''' Same as LoadByID: awaits the query and returns Nothing when no row has the key.
    ''' </summary>
    Public Shared Async Function LoadByIDAsync(ByVal gOrderPickItemID As Guid,
                                        ByVal scConnection As SqlConnection,
                                        Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of PosShopifyOrderPickItem)
        Dim rPosShopifyOrderPickItem As PosShopifyOrderPickItem
        Dim strSQL As String

        rPosShopifyOrderPickItem = Nothing
        strSQL = "SELECT [OrderPickItemID], [OrderPickID], [OrderPickItemShopifyID], [ProductCode], [OrderPickItemWeightBased], [OrderPickItemQuantity], [OrderPickItemWeight], [OrderPickItemNotes], [OrderPickItemTaxable], [OrderPickItemUnitPriceIncTax], [OrderPickItemUnitPriceTax]" & vbNewLine &
                 "FROM [PosShopifyOrderPickItems]" & vbNewLine &
                 "WHERE [OrderPickItemID] = @OrderPickItemID"
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            With scCommand
                .CommandTimeout = SQLTIMEOUT
                .Parameters.Add("@OrderPickItemID", SqlDbType.UniqueIdentifier).Value = gOrderPickItemID
                Using drReader As SqlDataReader = Await .ExecuteReaderAsync
                    With drReader
                        Try
                            If Await .ReadAsync Then rPosShopifyOrderPickItem = New PosShopifyOrderPickItem(drReader)
                        Finally
                            .Close()
                        End Try
                    End With
                End Using
            End With
        End Using

        Return rPosShopifyOrderPickItem
    End Function

#End Region

#Region "Save"
    ''' <summary>
    ''' Same flag logic as Save. The flags are cleared only after the awaited statement completes,
    ''' so callers must await one save of an item before starting another. Otherwise both calls can
    ''' see the item as new and send two INSERTs.
    ''' </summary>
    Public Async Function SaveAsync(ByVal scConnection As SqlConnection,
                            Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        If m_blnIsNew Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                With scCommand
                    SetParamsInsert(scCommand)
                    Await .ExecuteNonQueryAsync
                    m_blnIsNew = False
                    m_blnIsDirty = False
                End With
            End Using
        ElseIf m_blnIsDirty Then
            Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
                With scCommand
                    SetParamsUpdate(scCommand)
                    Await .ExecuteNonQueryAsync
                    m_blnIsNew = False
                    m_blnIsDirty = False
                End With
            End Using
        End If
    End Function

#End Region

#Region "Delete"
    ''' <summary>
    ''' Skips items that were never saved, like Delete, and awaits the single DELETE.
    ''' </summary>
    Public Async Function DeleteAsync(ByVal scConnection As SqlConnection,
                               Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        If Not m_blnIsNew Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                With scCommand
                    SetParamsDelete(scCommand)
                    Await .ExecuteNonQueryAsync
                End With
            End Using
        End If
    End Function

#End Region

#Region "Save List"
    ''' <summary>
    ''' Uses the same new-or-dirty filter as the synchronous list Save and merges without the delete
    ''' clause, so unlisted rows remain.
    ''' </summary>
    Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of PosShopifyOrderPickItem),
                                    ByVal scConnection As SqlConnection,
                                    Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Dim lnkRecords As LinkedList(Of PosShopifyOrderPickItem)
        Dim lngResult As Integer
        lnkRecords = New LinkedList(Of PosShopifyOrderPickItem)
        For Each rPosShopifyOrderPickItem As PosShopifyOrderPickItem In lstRecords
            If rPosShopifyOrderPickItem.m_blnIsNew OrElse rPosShopifyOrderPickItem.m_blnIsDirty Then lnkRecords.AddLast(rPosShopifyOrderPickItem)
        Next
        lngResult = Await BulkMergeAsync(lnkRecords.ToArray, True, True, False, scConnection, stTransaction)
        Return lngResult
    End Function

#End Region

#Region "Sync List"
    ''' <summary>
    ''' Like Sync, this passes every item with delete enabled. Table rows whose keys are missing
    ''' from the list are removed, and an empty list empties the table.
    ''' </summary>
    Public Shared Async Function SyncAsync(ByVal lstRecords As List(Of PosShopifyOrderPickItem),
                                    ByVal scConnection As SqlConnection,
                                    Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Dim lngResult As Integer
        lngResult = Await BulkMergeAsync(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
        Return lngResult
    End Function

#End Region

#Region "Delete List"
    ''' <summary>
    ''' Deletes by key for every item through BulkDeleteAsync and returns the count reported for the
    ''' DELETE.
    ''' </summary>
    Public Shared Async Function DeleteAsync(ByVal lstRecords As List(Of PosShopifyOrderPickItem),
                                      ByVal scConnection As SqlConnection,
                                      Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Dim lngResult As Integer
        lngResult = Await BulkDeleteAsync(lstRecords.ToArray, scConnection, stTransaction)
        Return lngResult
    End Function

#End Region

#Region "Bulk Merge"
    ''' <summary>
    ''' Same steps and cleanup order as BulkMerge, with the CREATE statements and the MERGE awaited.
    ''' WriteToServer and both DROP statements in the Finally blocks run synchronously, so those
    ''' steps block the calling thread while they run.
    ''' </summary>
    Private Shared Async Function BulkMergeAsync(ByVal atRecords() As PosShopifyOrderPickItem,
                                       ByVal blnInsert As Boolean,
                                       ByVal blnUpdate As Boolean,
                                       ByVal blnDelete As Boolean,
                                       ByVal scConnection As SqlConnection,
                                       ByVal stTransaction As SqlTransaction) As Task(Of Integer)
        Dim dtSource As DataTable
        Dim drNew As DataRow
        Dim strSQL As String
        Dim lngResult As Integer
        strSQL = "CREATE TABLE [#Source] " &
                 "([OrderPickItemID] UNIQUEIDENTIFIER, " &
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
                  "[__RecordIndex__] BIGINT IDENTITY(0, 1))"
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync
        End Using

        Try
            'Create temp output table
            strSQL = "CREATE TABLE [#Output] " &
                     "([__RecordIndex__] BIGINT)"
            Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.CommandTimeout = SQLTIMEOUT
                Await scCommand.ExecuteNonQueryAsync
            End Using

            Try
                'Fill data table
                dtSource = CreateBulkMergeTable()
                Try
                    For Each rPosShopifyOrderPickItem As PosShopifyOrderPickItem In atRecords
                        drNew = dtSource.NewRow
                        rPosShopifyOrderPickItem.SetRowMerge(drNew)
                        dtSource.Rows.Add(drNew)
                    Next

                    Using sbc As SqlBulkCopy = New SqlBulkCopy(scConnection,
                                                               SqlBulkCopyOptions.Default,
                                                               stTransaction)
                        sbc.DestinationTableName = "#Source"
                        For Each dcColumn As DataColumn In dtSource.Columns
                            sbc.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                        Next
                        ' Synchronous copy inside the async method. It must complete before the
                        ' MERGE is built and run, since the MERGE reads #Source.
                        sbc.WriteToServer(dtSource)
                    End Using

                    'Merge the records
                    Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, scConnection, stTransaction)
                        ' The awaited batch result becomes the return value, as in BulkMerge.
                        lngResult = Await scMerge.ExecuteNonQueryAsync
                    End Using

                Finally
                    dtSource.Dispose()
                End Try
            Finally
                'Drop temp output table
                strSQL = "DROP TABLE [#Output]"
                ' Drops #Output synchronously even when the awaited merge has thrown, before the
                ' outer Finally drops #Source.
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = SQLTIMEOUT
                    scCommand.ExecuteNonQuery()
                End Using
            End Try
        Finally
            'Drop temp table
            strSQL = "DROP TABLE [#Source]"
            ' Outermost cleanup, reached after any failure that follows the #Source CREATE.
            Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.CommandTimeout = SQLTIMEOUT
                scCommand.ExecuteNonQuery()
            End Using
        End Try

        Return lngResult
    End Function

#End Region

#Region "Bulk Delete"
    ''' <summary>
    ''' Same steps as BulkDelete: awaited CREATE and DELETE, synchronous bulk copy, and a
    ''' synchronous DROP of #Source in the Finally.
    ''' </summary>
    Private Shared Async Function BulkDeleteAsync(ByVal atRecords() As PosShopifyOrderPickItem,
                                        ByVal scConnection As SqlConnection,
                                        ByVal stTransaction As SqlTransaction) As Task(Of Integer)
        Dim dtSource As DataTable
        Dim drNew As DataRow
        Dim strSQL As String
        Dim lngResult As Integer
        strSQL = "CREATE TABLE [#Source] " &
                 "([OrderPickItemID] UNIQUEIDENTIFIER)"
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync
        End Using
        Try
            'Fill data table
            dtSource = CreateBulkDeleteTable()
            Try
                For Each rPosShopifyOrderPickItem As PosShopifyOrderPickItem In atRecords
                    drNew = dtSource.NewRow
                    rPosShopifyOrderPickItem.SetRowDelete(drNew)
                    dtSource.Rows.Add(drNew)
                Next
                Using sbc As SqlBulkCopy = New SqlBulkCopy(scConnection,
                                                           SqlBulkCopyOptions.Default,
                                                           stTransaction)
                    sbc.DestinationTableName = "#Source"
                    For Each dcColumn As DataColumn In dtSource.Columns
                        sbc.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next
                    ' All keys must be in #Source before the DELETE runs, because the join reads
                    ' that table.
                    sbc.WriteToServer(dtSource)
                End Using

                'Merge the records
                Using scMerge As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                    lngResult = Await scMerge.ExecuteNonQueryAsync
                End Using
            Finally
                dtSource.Dispose()
            End Try
        Finally
            'Drop temp table
            strSQL = "DROP TABLE [#Source]"
            Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.CommandTimeout = SQLTIMEOUT
                ' Runs whether or not the DELETE succeeded, so #Source is removed from the session
                ' after a failure.
                scCommand.ExecuteNonQuery()
            End Using
        End Try

        Return lngResult
    End Function

#End Region

#Region "LoadByOrderPickID"
    ''' <summary>
    ''' Async form of LoadByOrderPickID. It awaits the reader and each row and returns an empty list
    ''' when the pick has no items.
    ''' </summary>
    Public Shared Async Function LoadByOrderPickIDAsync(ByVal gOrderPickID As Guid,
                                             ByVal scConnection As SqlConnection,
                                             Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of PosShopifyOrderPickItem))
        Dim lstResults As List(Of PosShopifyOrderPickItem)
        Dim strSQL As String

        lstResults = New List(Of PosShopifyOrderPickItem)
        strSQL = "SELECT [OrderPickItemID], [OrderPickID], [OrderPickItemShopifyID], [ProductCode], [OrderPickItemWeightBased], [OrderPickItemQuantity], [OrderPickItemWeight], [OrderPickItemNotes], [OrderPickItemTaxable], [OrderPickItemUnitPriceIncTax], [OrderPickItemUnitPriceTax]" & vbNewLine &
                 "FROM [PosShopifyOrderPickItems]" & vbNewLine &
                 "WHERE [OrderPickID] = @OrderPickID"
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            With scCommand
                .CommandTimeout = SQLTIMEOUT
                .Parameters.Add("@OrderPickID", SqlDbType.UniqueIdentifier).Value = gOrderPickID
                Using drReader As SqlDataReader = Await .ExecuteReaderAsync
                    With drReader
                        Try
                            While Await .ReadAsync
                                lstResults.Add(New PosShopifyOrderPickItem(drReader))
                            End While
                        Finally
                            .Close()
                        End Try
                    End With
                End Using
            End With
        End Using

        Return lstResults
    End Function

#End Region


#End Region

End Class
