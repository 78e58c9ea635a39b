' Defines a strongly typed ADO.NET table and row pair for sub-operation records, and a helper that
' builds a LIKE search parameter for their notes. clsDtSubOperation builds fourteen columns in a
' fixed order in InitClass and keeps each DataColumn in a field. InitVars rebinds those fields by
' name after deserialization and cloning, so the fields point at columns that belong to the
' current instance. Rows come from NewRowFromBuilder, so each row is a clsDrSubOperation that
' keeps a reference to its typed table and reads and writes cells through those cached columns.
' Row changes pass through the overridden On* hooks, which raise them again as typed events.
#Region "Imports"

Imports System.Data.SqlClient
Imports System.Runtime.Serialization

#End Region

Partial Public NotInheritable Class clsDbSubOperation

    #Region "Db Operations"

#Region "LIKE"


        Friend Shared Function LikeParamSubOperationNotes(strSubOperationNotes As String) As SqlParameter
            Return New SqlParameter With
                   {
                       .ParameterName = "@SubOperationNotes",
                       .SqlDbType = SqlDbType.NVarChar,
                       .Value = "%" & strSubOperationNotes.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
                   }
        End Function


#End Region

#End Region

#Region "Table"


        ''' <summary>
        ''' Typed DataTable for SubOperation records. Both the table's column accessors and every
        ''' clsDrSubOperation property go through the cached column fields, so those fields must
        ''' point at columns in this instance's own Columns collection.
        ''' </summary>
        Public Class clsDtSubOperation
            Inherits TypedTableBase(Of clsDrSubOperation)

#Region "Column Fields"


            ''' <summary>
            ''' Cached column objects, one for each column added in InitClass and in the same order.
            ''' They are set there and rebound by name in InitVars.
            ''' </summary>
            Private m_dcfldSubOperationID As DataColumn
            Private m_dcfldSubOperationDate As DataColumn
            Private m_dcfldSubOperationWeight As DataColumn
            Private m_dcfldOperatorCode As DataColumn
            Private m_dcfldProductTypeID As DataColumn
            Private m_dcfldSubOperationTransactionID As DataColumn
            Private m_dcfldSubOperationKillNumber As DataColumn
            Private m_dcfldSubOperationProductEAN As DataColumn
            Private m_dcfldSubOperationProcessed As DataColumn
            Private m_dcfldSubOperationCount As DataColumn
            Private m_dcfldSubOperationExported As DataColumn
            Private m_dcfldSubOperationProductCode As DataColumn

            ''' <summary>
            ''' These two are created and rebound the same way as the fld-prefixed fields, and they
            ''' occupy the last two ItemArray positions.
            ''' </summary>
            Private m_dcSubOperationMachineName As DataColumn
            Private m_dcSubOperationNotes As DataColumn


#End Region

#Region "Constructors"


            ''' <summary>
            ''' Builds an empty table with its full schema. BeginInit and EndInit bracket InitClass
            ''' so all fourteen columns are added as one initialization.
            ''' </summary>
            Public Sub New()
                MyBase.New()
                Me.TableName = "SubOperation"
                Me.BeginInit()
                Me.InitClass()
                Me.EndInit()
            End Sub


            ''' <summary>
            ''' Copies only table-level settings: name, prefix and capacity always, and case
            ''' sensitivity, locale and namespace only where they differ from the owning DataSet. It
            ''' adds no columns and does not call InitVars, so the column fields stay Nothing until
            ''' columns exist and InitVars runs. The source table must belong to a DataSet, because
            ''' each comparison dereferences table.DataSet.
            ''' </summary>
            Friend Sub New(table As DataTable)
                MyBase.New()
                Me.TableName = table.TableName
                ' Assigning only on a difference lets a table that matches its DataSet keep
                ' following the DataSet's setting instead of fixing its own value.
                If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                    Me.CaseSensitive = table.CaseSensitive
                End If
                ' Cultures are compared by their ToString names rather than by reference, so two
                ' equal culture objects count as the same.
                If (table.Locale.ToString() <> table.DataSet.Locale.ToString()) Then
                    Me.Locale = table.Locale
                End If
                If (table.Namespace <> table.DataSet.Namespace) Then
                    Me.Namespace = table.Namespace
                End If
                Me.Prefix = table.Prefix
                Me.MinimumCapacity = table.MinimumCapacity
            End Sub


            ''' <summary>
            ''' Serialization constructor. The base restores the columns from the stream, so
            ''' InitVars must follow to bind the cached fields to those restored columns by name.
            ''' InitClass is not used here because the columns already exist.
            ''' </summary>
            Protected Sub New(info As SerializationInfo, context As StreamingContext)
                MyBase.New(info, context)
                Me.InitVars()
            End Sub


#End Region

#Region "Columns"


            ''' <summary>
            ''' Each column accessor returns its cached field. It is Nothing on a table built by the
            ''' Friend copy constructor until InitVars has run.
            ''' </summary>
            Public ReadOnly Property fldSubOperationIDColumn() As DataColumn
                Get
                    Return m_dcfldSubOperationID
                End Get
            End Property


            Public ReadOnly Property fldSubOperationDateColumn() As DataColumn
                Get
                    Return m_dcfldSubOperationDate
                End Get
            End Property


            Public ReadOnly Property fldSubOperationWeightColumn() As DataColumn
                Get
                    Return m_dcfldSubOperationWeight
                End Get
            End Property


            Public ReadOnly Property fldOperatorCodeColumn() As DataColumn
                Get
                    Return m_dcfldOperatorCode
                End Get
            End Property


            Public ReadOnly Property fldProductTypeIDColumn() As DataColumn
                Get
                    Return m_dcfldProductTypeID
                End Get
            End Property


            Public ReadOnly Property fldSubOperationTransactionIDColumn() As DataColumn
                Get
                    Return m_dcfldSubOperationTransactionID
                End Get
            End Property


            Public ReadOnly Property fldSubOperationKillNumberColumn() As DataColumn
                Get
                    Return m_dcfldSubOperationKillNumber
                End Get
            End Property


            Public ReadOnly Property fldSubOperationProductEANColumn() As DataColumn
                Get
                    Return m_dcfldSubOperationProductEAN
                End Get
            End Property


            Public ReadOnly Property fldSubOperationProcessedColumn() As DataColumn
                Get
                    Return m_dcfldSubOperationProcessed
                End Get
            End Property


            Public ReadOnly Property fldSubOperationCountColumn() As DataColumn
                Get
                    Return m_dcfldSubOperationCount
                End Get
            End Property


            Public ReadOnly Property fldSubOperationExportedColumn() As DataColumn
                Get
                    Return m_dcfldSubOperationExported
                End Get
            End Property


            Public ReadOnly Property fldSubOperationProductCodeColumn() As DataColumn
                Get
                    Return m_dcfldSubOperationProductCode
                End Get
            End Property


            Public ReadOnly Property SubOperationMachineNameColumn() As DataColumn
                Get
                    Return m_dcSubOperationMachineName
                End Get
            End Property

            Public ReadOnly Property SubOperationNotesColumn() As DataColumn
                Get
                    Return m_dcSubOperationNotes
                End Get
            End Property


#End Region

#Region "Index"


            ''' <summary>
            ''' Returns Rows.Count, which includes rows marked Deleted that have not yet been
            ''' removed by AcceptChanges.
            ''' </summary>
            Public ReadOnly Property Count() As Integer
                Get
                    Return Me.Rows.Count
                End Get
            End Property


            ''' <summary>
            ''' Casts directly, relying on NewRowFromBuilder to make every row a clsDrSubOperation.
            ''' An index outside 0 to Count-1 throws from the Rows collection.
            ''' </summary>
            Default Public ReadOnly Property Item(index As Integer) As clsDrSubOperation
                Get
                    Return DirectCast(Me.Rows(index), clsDrSubOperation)
                End Get
            End Property


#End Region

#Region "Events"


            ''' <summary>
            ''' Typed counterparts of RowChanging, RowChanged, RowDeleting and RowDeleted. The On*
            ''' overrides raise them after the base class has raised the untyped events.
            ''' </summary>
            Public Event SubOperationRowChanging As SubOperationRowChangeEventHandler
            Public Event SubOperationRowChanged As SubOperationRowChangeEventHandler
            Public Event SubOperationRowDeleting As SubOperationRowChangeEventHandler
            Public Event SubOperationRowDeleted As SubOperationRowChangeEventHandler

            ''' <summary>
            ''' Handler signature shared by all four typed events. The arguments carry the row
            ''' already cast to clsDrSubOperation together with the DataRowAction.
            ''' </summary>
            Public Delegate Sub SubOperationRowChangeEventHandler(sender As Object, e As clsDtSubOperationRowChangeEventArgs)

#End Region

#Region "Methods"


            ''' <summary>
            ''' The row must be detached and created by this table, for example by
            ''' NewSubOperationRow, or Rows.Add throws.
            ''' </summary>
            Public Overloads Sub AddSubOperationRow(row As clsDrSubOperation)
                Me.Rows.Add(row)
            End Sub


            ''' <summary>
            ''' Creates, fills and appends a row in one step. ItemArray assigns by position, so the
            ''' array order must match the order of columns in InitClass: element 0 goes to the ID,
            ''' element 11 to the product code, 12 to the machine name and 13 to the notes.
            ''' Reordering either list would put values in the wrong columns or fail type
            ''' conversion. Because the parameters are non-nullable value types, the nullable
            ''' numeric and Boolean columns cannot be left DBNull here; use NewSubOperationRow and
            ''' the SetXxxNull methods instead.
            ''' </summary>
            Public Overloads Function AddSubOperationRow(fldSubOperationID As Long,
                                                         fldSubOperationDate As DateTime, fldSubOperationWeight As Decimal, fldOperatorCode As Short,
                                                         fldProductTypeID As Int32, fldSubOperationTransactionID As Long, fldSubOperationKillNumber As Long,
                                                         fldSubOperationProductEAN As Long, fldSubOperationProcessed As Boolean, fldSubOperationCount As Int32,
                                                         fldSubOperationExported As Boolean, fldSubOperationProductCode As String, SubOperationMachineName As String,
                                                         SubOperationNotes As String) As clsDrSubOperation
                Dim rowclsDrSubOperation As clsDrSubOperation = CType(Me.NewRow(), clsDrSubOperation)
                Dim columnValuesArray() As Object = New Object() {
                    fldSubOperationID, fldSubOperationDate, fldSubOperationWeight, fldOperatorCode,
                    fldProductTypeID, fldSubOperationTransactionID, fldSubOperationKillNumber, fldSubOperationProductEAN,
                    fldSubOperationProcessed, fldSubOperationCount, fldSubOperationExported, fldSubOperationProductCode,
                    SubOperationMachineName, SubOperationNotes}
                ' Values are converted to the column types while the row is still detached, so a
                ' value that cannot convert throws before the table changes.
                rowclsDrSubOperation.ItemArray = columnValuesArray
                Me.Rows.Add(rowclsDrSubOperation)
                Return rowclsDrSubOperation
            End Function


            ''' <summary>
            ''' The base Clone builds the copy through CreateInstance and gives it this table's
            ''' schema. InitVars then rebinds the clone's fields by name to the clone's own columns,
            ''' so its accessors never refer to this table's columns.
            ''' </summary>
            Public Overrides Function Clone() As DataTable
                Dim cln As clsDtSubOperation = CType(MyBase.Clone(), clsDtSubOperation)
                cln.InitVars()
                Return cln
            End Function


            ''' <summary>
            ''' The base class calls this whenever it needs a fresh instance, including during
            ''' Clone, so copies are of this typed class and not a plain DataTable.
            ''' </summary>
            Protected Overrides Function CreateInstance() As DataTable
                Return New clsDtSubOperation()
            End Function


            ''' <summary>
            ''' Looks up each column by name in the current Columns collection. A name with no
            ''' matching column leaves that field Nothing instead of throwing, and the failure then
            ''' shows up later at the accessor.
            ''' </summary>
            Friend Sub InitVars()
                m_dcfldSubOperationID = MyBase.Columns(FieldNamefldSubOperationID)
                m_dcfldSubOperationDate = MyBase.Columns(FieldNamefldSubOperationDate)
                m_dcfldSubOperationWeight = MyBase.Columns(FieldNamefldSubOperationWeight)
                m_dcfldOperatorCode = MyBase.Columns(FieldNamefldOperatorCode)
                m_dcfldProductTypeID = MyBase.Columns(FieldNamefldProductTypeID)
                m_dcfldSubOperationTransactionID = MyBase.Columns(FieldNamefldSubOperationTransactionID)
                m_dcfldSubOperationKillNumber = MyBase.Columns(FieldNamefldSubOperationKillNumber)
                m_dcfldSubOperationProductEAN = MyBase.Columns(FieldNamefldSubOperationProductEAN)
                m_dcfldSubOperationProcessed = MyBase.Columns(FieldNamefldSubOperationProcessed)
                m_dcfldSubOperationCount = MyBase.Columns(FieldNamefldSubOperationCount)
                m_dcfldSubOperationExported = MyBase.Columns(FieldNamefldSubOperationExported)
                m_dcfldSubOperationProductCode = MyBase.Columns(FieldNamefldSubOperationProductCode)

                Me.m_dcSubOperationMachineName = MyBase.Columns(FieldNameSubOperationMachineName)
                Me.m_dcSubOperationNotes = MyBase.Columns(FieldNameSubOperationNotes)

            End Sub


            ''' <summary>
            ''' Adds the columns in a fixed order that defines ItemArray positions. The ID, date,
            ''' weight, operator code and product type ID columns reject DBNull, and the other nine
            ''' accept it. Each column maps as an XML element. No default values are set, so a fresh
            ''' row holds DBNull in every column until it is assigned.
            ''' </summary>
            Private Sub InitClass()
                Me.m_dcfldSubOperationID = New DataColumn(FieldNamefldSubOperationID, GetType(Long), Nothing, System.Data.MappingType.Element)
                Me.m_dcfldSubOperationID.AllowDBNull = False
                MyBase.Columns.Add(Me.m_dcfldSubOperationID)
                Me.m_dcfldSubOperationDate = New DataColumn(FieldNamefldSubOperationDate, GetType(DateTime), Nothing, System.Data.MappingType.Element)
                Me.m_dcfldSubOperationDate.AllowDBNull = False
                MyBase.Columns.Add(Me.m_dcfldSubOperationDate)
                Me.m_dcfldSubOperationWeight = New DataColumn(FieldNamefldSubOperationWeight, GetType(Decimal), Nothing, System.Data.MappingType.Element)
                Me.m_dcfldSubOperationWeight.AllowDBNull = False
                MyBase.Columns.Add(Me.m_dcfldSubOperationWeight)
                Me.m_dcfldOperatorCode = New DataColumn(FieldNamefldOperatorCode, GetType(Short), Nothing, System.Data.MappingType.Element)
                Me.m_dcfldOperatorCode.AllowDBNull = False
                MyBase.Columns.Add(Me.m_dcfldOperatorCode)
                Me.m_dcfldProductTypeID = New DataColumn(FieldNamefldProductTypeID, GetType(Int32), Nothing, System.Data.MappingType.Element)
                Me.m_dcfldProductTypeID.AllowDBNull = False
                MyBase.Columns.Add(Me.m_dcfldProductTypeID)
                Me.m_dcfldSubOperationTransactionID = New DataColumn(FieldNamefldSubOperationTransactionID, GetType(Long), Nothing, System.Data.MappingType.Element)
                Me.m_dcfldSubOperationTransactionID.AllowDBNull = True
                MyBase.Columns.Add(Me.m_dcfldSubOperationTransactionID)
                Me.m_dcfldSubOperationKillNumber = New DataColumn(FieldNamefldSubOperationKillNumber, GetType(Long), Nothing, System.Data.MappingType.Element)
                Me.m_dcfldSubOperationKillNumber.AllowDBNull = True
                MyBase.Columns.Add(Me.m_dcfldSubOperationKillNumber)
                Me.m_dcfldSubOperationProductEAN = New DataColumn(FieldNamefldSubOperationProductEAN, GetType(Long), Nothing, System.Data.MappingType.Element)
                Me.m_dcfldSubOperationProductEAN.AllowDBNull = True
                MyBase.Columns.Add(Me.m_dcfldSubOperationProductEAN)
                Me.m_dcfldSubOperationProcessed = New DataColumn(FieldNamefldSubOperationProcessed, GetType(Boolean), Nothing, System.Data.MappingType.Element)
                Me.m_dcfldSubOperationProcessed.AllowDBNull = True
                MyBase.Columns.Add(Me.m_dcfldSubOperationProcessed)
                Me.m_dcfldSubOperationCount = New DataColumn(FieldNamefldSubOperationCount, GetType(Int32), Nothing, System.Data.MappingType.Element)
                Me.m_dcfldSubOperationCount.AllowDBNull = True
                MyBase.Columns.Add(Me.m_dcfldSubOperationCount)
                Me.m_dcfldSubOperationExported = New DataColumn(FieldNamefldSubOperationExported, GetType(Boolean), Nothing, System.Data.MappingType.Element)
                Me.m_dcfldSubOperationExported.AllowDBNull = True
                MyBase.Columns.Add(Me.m_dcfldSubOperationExported)
                Me.m_dcfldSubOperationProductCode = New DataColumn(FieldNamefldSubOperationProductCode, GetType(String), Nothing, System.Data.MappingType.Element)
                Me.m_dcfldSubOperationProductCode.AllowDBNull = True
                MyBase.Columns.Add(Me.m_dcfldSubOperationProductCode)

                Me.m_dcSubOperationMachineName = New DataColumn(FieldNameSubOperationMachineName, GetType(String), Nothing, System.Data.MappingType.Element)
                Me.m_dcSubOperationMachineName.AllowDBNull = True
                MyBase.Columns.Add(Me.m_dcSubOperationMachineName)

                Me.m_dcSubOperationNotes = New DataColumn(FieldNameSubOperationNotes, GetType(String), Nothing, System.Data.MappingType.Element)
                Me.m_dcSubOperationNotes.AllowDBNull = True
                MyBase.Columns.Add(Me.m_dcSubOperationNotes)

            End Sub


            ''' <summary>
            ''' Returns a detached row with this table's schema. Fill the five non-nullable columns
            ''' before adding the row with AddSubOperationRow, because adding it with DBNull in any
            ''' of them throws.
            ''' </summary>
            Public Function NewSubOperationRow() As clsDrSubOperation
                Return CType(Me.NewRow(), clsDrSubOperation)
            End Function


            ''' <summary>
            ''' NewRow calls this, which makes every row of the table a clsDrSubOperation. The casts
            ''' in Item, NewSubOperationRow and the On* overrides rely on that.
            ''' </summary>
            Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
                Return New clsDrSubOperation(builder)
            End Function


            ''' <summary>
            ''' Reports the row type to the base class, for example when it builds typed row arrays.
            ''' </summary>
            Protected Overrides Function GetRowType() As Type
                Return GetType(clsDrSubOperation)
            End Function


            ''' <summary>
            ''' The base call comes first so untyped RowChanged handlers run before the typed one.
            ''' The typed event arguments are allocated only when a handler is attached.
            ''' </summary>
            Protected Overrides Sub OnRowChanged(e As DataRowChangeEventArgs)
                MyBase.OnRowChanged(e)
                If (Not (Me.SubOperationRowChangedEvent) Is Nothing) Then
                    RaiseEvent SubOperationRowChanged(Me, New clsDtSubOperationRowChangeEventArgs(CType(e.Row, clsDrSubOperation), e.Action))
                End If
            End Sub

            ''' <summary>
            ''' Throwing from a SubOperationRowChanging handler cancels the pending change, as with
            ''' the untyped event.
            ''' </summary>
            Protected Overrides Sub OnRowChanging(e As DataRowChangeEventArgs)
                MyBase.OnRowChanging(e)
                If (Not (Me.SubOperationRowChangingEvent) Is Nothing) Then
                    RaiseEvent SubOperationRowChanging(Me, New clsDtSubOperationRowChangeEventArgs(CType(e.Row, clsDrSubOperation), e.Action))
                End If
            End Sub

            ''' <summary>
            ''' The row is already in the Deleted state here, so a handler that reads current values
            ''' through the typed properties gets DeletedRowInaccessibleException.
            ''' </summary>
            Protected Overrides Sub OnRowDeleted(e As DataRowChangeEventArgs)
                MyBase.OnRowDeleted(e)
                If (Not (Me.SubOperationRowDeletedEvent) Is Nothing) Then
                    RaiseEvent SubOperationRowDeleted(Me, New clsDtSubOperationRowChangeEventArgs(CType(e.Row, clsDrSubOperation), e.Action))
                End If
            End Sub

            ''' <summary>
            ''' Raised before the row is marked Deleted, so handlers can still read its current
            ''' values.
            ''' </summary>
            Protected Overrides Sub OnRowDeleting(e As DataRowChangeEventArgs)
                MyBase.OnRowDeleting(e)
                If (Not (Me.SubOperationRowDeletingEvent) Is Nothing) Then
                    RaiseEvent SubOperationRowDeleting(Me, New clsDtSubOperationRowChangeEventArgs(CType(e.Row, clsDrSubOperation), e.Action))
                End If
            End Sub


            ''' <summary>
            ''' Rows.Remove deletes and detaches the row at once, so no row is left in the Deleted
            ''' state for an adapter to send as a delete. Use the row's Delete method when the
            ''' deletion must be saved.
            ''' </summary>
            Public Sub RemoveSubOperationRow(row As clsDrSubOperation)
                Me.Rows.Remove(row)
            End Sub


#End Region

        End Class


#End Region

#Region "Row"


        Partial Public Class clsDrSubOperation
            Inherits DataRow

#Region "Fields"


#End Region

#Region "Constructor"


            ''' <summary>
            ''' Rows are built by the table's NewRowFromBuilder, so Me.Table is a clsDtSubOperation
            ''' here. The cast result is kept, and every property below reaches its cell through
            ''' that table's cached column fields.
            ''' </summary>
            Friend Sub New(rb As DataRowBuilder)
                MyBase.New(rb)
                Me.m_dtSubOperation = CType(Me.Table, clsDtSubOperation)
            End Sub


#End Region

#Region "Properties"


            ''' <summary>
            ''' The five non-nullable properties cast directly. On a fresh row whose value is still
            ''' DBNull, they throw a plain InvalidCastException rather than StrongTypingException.
            ''' </summary>
            Public Property fldSubOperationID() As Long
                Get
                    Return CType(Me(Me.m_dtSubOperation.fldSubOperationIDColumn), Long)
                End Get
                Set(value As Long)
                    Me(Me.m_dtSubOperation.fldSubOperationIDColumn) = value
                End Set
            End Property


            Public Property fldSubOperationDate() As DateTime
                Get
                    Return CType(Me(Me.m_dtSubOperation.fldSubOperationDateColumn), DateTime)
                End Get
                Set(value As DateTime)
                    Me(Me.m_dtSubOperation.fldSubOperationDateColumn) = value
                End Set
            End Property


            Public Property fldSubOperationWeight() As Decimal
                Get
                    Return CType(Me(Me.m_dtSubOperation.fldSubOperationWeightColumn), Decimal)
                End Get
                Set(value As Decimal)
                    Me(Me.m_dtSubOperation.fldSubOperationWeightColumn) = value
                End Set
            End Property


            Public Property fldOperatorCode() As Short
                Get
                    Return CType(Me(Me.m_dtSubOperation.fldOperatorCodeColumn), Short)
                End Get
                Set(value As Short)
                    Me(Me.m_dtSubOperation.fldOperatorCodeColumn) = value
                End Set
            End Property


            Public Property fldProductTypeID() As Int32
                Get
                    Return CType(Me(Me.m_dtSubOperation.fldProductTypeIDColumn), Int32)
                End Get
                Set(value As Int32)
                    Me(Me.m_dtSubOperation.fldProductTypeIDColumn) = value
                End Set
            End Property


            ''' <summary>
            ''' Nullable column: casting DBNull to Long fails, and that failure is thrown again as
            ''' StrongTypingException with the cast error as inner exception. Call
            ''' IsfldSubOperationTransactionIDNull first when the value may be absent.
            ''' </summary>
            Public Property fldSubOperationTransactionID() As Long
                Get
                    Try
                        Return CType(Me(Me.m_dtSubOperation.fldSubOperationTransactionIDColumn), Long)
                    Catch e As InvalidCastException
                        Throw New StrongTypingException("The value for column 'fldSubOperationTransactionID' in table 'dtDataTable' is DBNull.", e)
                    End Try
                End Get
                Set(value As Long)
                    Me(Me.m_dtSubOperation.fldSubOperationTransactionIDColumn) = value
                End Set
            End Property


            ''' <summary>
            ''' Checks the current cell for DBNull without casting, so it never throws on an empty
            ''' value.
            ''' </summary>
            Public Function IsfldSubOperationTransactionIDNull() As Boolean
                Return Me.IsNull(Me.m_dtSubOperation.fldSubOperationTransactionIDColumn)
            End Function


            ''' <summary>
            ''' Writing DBNull is the only way to clear this column, because the setter takes a
            ''' non-nullable Long.
            ''' </summary>
            Public Sub SetfldSubOperationTransactionIDNull()
                Me(Me.m_dtSubOperation.fldSubOperationTransactionIDColumn) = Convert.DBNull
            End Sub


            ''' <summary>
            ''' Same pattern as the transaction ID: DBNull is reported as StrongTypingException, and
            ''' IsfldSubOperationKillNumberNull should guard reads.
            ''' </summary>
            Public Property fldSubOperationKillNumber() As Long
                Get
                    Try
                        Return CType(Me(Me.m_dtSubOperation.fldSubOperationKillNumberColumn), Long)
                    Catch e As InvalidCastException
                        Throw New StrongTypingException("The value for column 'fldSubOperationKillNumber' in table 'dtDataTable' is DBNull.", e)
                    End Try
                End Get
                Set(value As Long)
                    Me(Me.m_dtSubOperation.fldSubOperationKillNumberColumn) = value
                End Set
            End Property


            Public Function IsfldSubOperationKillNumberNull() As Boolean
                Return Me.IsNull(Me.m_dtSubOperation.fldSubOperationKillNumberColumn)
            End Function


            Public Sub SetfldSubOperationKillNumberNull()
                Me(Me.m_dtSubOperation.fldSubOperationKillNumberColumn) = Convert.DBNull
            End Sub


            ''' <summary>
            ''' Stored as a Long, so leading zeros in the source digits are not kept. Guard reads
            ''' with IsfldSubOperationProductEANNull.
            ''' </summary>
            Public Property fldSubOperationProductEAN() As Long
                Get
                    Try
                        Return CType(Me(Me.m_dtSubOperation.fldSubOperationProductEANColumn), Long)
                    Catch e As InvalidCastException
                        Throw New StrongTypingException("The value for column 'fldSubOperationProductEAN' in table 'dtDataTable' is DBNull.", e)
                    End Try
                End Get
                Set(value As Long)
                    Me(Me.m_dtSubOperation.fldSubOperationProductEANColumn) = value
                End Set
            End Property


            Public Function IsfldSubOperationProductEANNull() As Boolean
                Return Me.IsNull(Me.m_dtSubOperation.fldSubOperationProductEANColumn)
            End Function


            Public Sub SetfldSubOperationProductEANNull()
                Me(Me.m_dtSubOperation.fldSubOperationProductEANColumn) = Convert.DBNull
            End Sub


            ''' <summary>
            ''' Only IsfldSubOperationProcessedNull can tell an unset flag apart from False, because
            ''' this getter throws for DBNull and cannot return a third state.
            ''' </summary>
            Public Property fldSubOperationProcessed() As Boolean
                Get
                    Try
                        Return CType(Me(Me.m_dtSubOperation.fldSubOperationProcessedColumn), Boolean)
                    Catch e As InvalidCastException
                        Throw New StrongTypingException("The value for column 'fldSubOperationProcessed' in table 'dtDataTable' is DBNull.", e)
                    End Try
                End Get
                Set(value As Boolean)
                    Me(Me.m_dtSubOperation.fldSubOperationProcessedColumn) = value
                End Set
            End Property


            Public Function IsfldSubOperationProcessedNull() As Boolean
                Return Me.IsNull(Me.m_dtSubOperation.fldSubOperationProcessedColumn)
            End Function


            Public Sub SetfldSubOperationProcessedNull()
                Me(Me.m_dtSubOperation.fldSubOperationProcessedColumn) = Convert.DBNull
            End Sub


            ''' <summary>
            ''' Guard reads with IsfldSubOperationCountNull. A stored zero and an absent count are
            ''' different states.
            ''' </summary>
            Public Property fldSubOperationCount() As Int32
                Get
                    Try
                        Return CType(Me(Me.m_dtSubOperation.fldSubOperationCountColumn), Int32)
                    Catch e As InvalidCastException
                        Throw New StrongTypingException("The value for column 'fldSubOperationCount' in table 'dtDataTable' is DBNull.", e)
                    End Try
                End Get
                Set(value As Int32)
                    Me(Me.m_dtSubOperation.fldSubOperationCountColumn) = value
                End Set
            End Property


            Public Function IsfldSubOperationCountNull() As Boolean
                Return Me.IsNull(Me.m_dtSubOperation.fldSubOperationCountColumn)
            End Function


            Public Sub SetfldSubOperationCountNull()
                Me(Me.m_dtSubOperation.fldSubOperationCountColumn) = Convert.DBNull
            End Sub


            ''' <summary>
            ''' As with the Processed flag, DBNull and False are separate states, and only
            ''' IsfldSubOperationExportedNull distinguishes them.
            ''' </summary>
            Public Property fldSubOperationExported() As Boolean
                Get
                    Try
                        Return CType(Me(Me.m_dtSubOperation.fldSubOperationExportedColumn), Boolean)
                    Catch e As InvalidCastException
                        Throw New StrongTypingException("The value for column 'fldSubOperationExported' in table 'dtDataTable' is DBNull.", e)
                    End Try
                End Get
                Set(value As Boolean)
                    Me(Me.m_dtSubOperation.fldSubOperationExportedColumn) = value
                End Set
            End Property


            Public Function IsfldSubOperationExportedNull() As Boolean
                Return Me.IsNull(Me.m_dtSubOperation.fldSubOperationExportedColumn)
            End Function


            Public Sub SetfldSubOperationExportedNull()
                Me(Me.m_dtSubOperation.fldSubOperationExportedColumn) = Convert.DBNull
            End Sub


            ''' <summary>
            ''' The Visual Basic cast from DBNull to String also throws InvalidCastException, so
            ''' this text column follows the same rule: a null cell throws StrongTypingException
            ''' instead of returning an empty string.
            ''' </summary>
            Public Property fldSubOperationProductCode() As String
                Get
                    Try
                        Return CType(Me(Me.m_dtSubOperation.fldSubOperationProductCodeColumn), String)
                    Catch e As InvalidCastException
                        Throw New StrongTypingException("The value for column 'fldSubOperationProductCode' in table 'dtDataTable' is DBNull.", e)
                    End Try
                End Get
                Set(value As String)
                    Me(Me.m_dtSubOperation.fldSubOperationProductCodeColumn) = value
                End Set
            End Property


            Public Function IsfldSubOperationProductCodeNull() As Boolean
                Return Me.IsNull(Me.m_dtSubOperation.fldSubOperationProductCodeColumn)
            End Function


            ''' <summary>
            ''' Stores DBNull so that IsfldSubOperationProductCodeNull returns True afterward.
            ''' </summary>
            Public Sub SetfldSubOperationProductCodeNull()
                Me(Me.m_dtSubOperation.fldSubOperationProductCodeColumn) = Convert.DBNull
            End Sub

#End Region

        End Class


#End Region

End Class
