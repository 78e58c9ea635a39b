' Maps rows of the [Operator] SQL Server table to objects and back, with a synchronous and an
' asynchronous form of each operation. A single record is read through a SqlDataReader constructor
' and written with a parameterised INSERT, UPDATE or DELETE; the private new and dirty flags
' choose which statement runs, the property setters set those flags, and Save clears them. Lists
' are written in bulk: the records go into an in-memory DataTable, SqlBulkCopy copies it into the
' session temp table #Source, and then one MERGE or joined DELETE runs against [Operator]. The
' MERGE's output rows are counted into a Changes value. The select, insert, update and merge
' texts, the upload DataTable, the temp table and the positional setters all use one fixed column
' order, so a column change must be made in all of them together.
Imports Valtatia.Logging
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Threading.Tasks
Imports System.Text
Imports System.Data.SqlClient

Public Class DbPcsOperator
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Raised by RaisePropertyChanged from each property setter, and only when Object.Equals
    ''' reports that the new value differs from the stored one. The reader constructors and the bulk
    ''' methods write the fields or flags directly and raise nothing.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' CommandTimeout counts seconds, so 30 lets each command run up to 30 seconds.
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30
    ''' <summary>
    ''' Column name of the bit that marks an uploaded row as changed. It names the upload DataTable
    ''' column and is tested in the MERGE's WHEN MATCHED clause. The CREATE TABLE texts for #Source
    ''' spell the same name literally, so they must stay equal to this value.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"




#Region " Persisted Fields "

    ''' <summary>
    ''' Key column. UPDATE and DELETE use it only in their WHERE clause, it is the only column of
    ''' the bulk-delete upload, and it is what the MERGE matches on.
    ''' </summary>
    Private m_shtfldOperatorCode As Short
    Private m_strfldOperatorName As String
    Private m_strfldOperatorPassword As String
    Private m_blnfldOperatorMaster As Boolean
    Private m_blnfldOperatorActive As Boolean
    Private m_strfldOperatorDomainUser As String
    Private m_strfldOperatorMSAGraderCode As String
    Private m_strfldOperatorDomainIdentifier As String
    ''' <summary>
    ''' The nullable fields (this one, the Guid and the TimeSpan) hold Nothing for a database NULL
    ''' and are written back as DBNull.Value by the parameter and row fillers.
    ''' </summary>
    Private m_intfldOperatorTimeoutMinutes As Integer?
    Private m_gOperatorPreviledge As Guid?
    Private m_strOperatorBarcode As String
    Private m_tsOperatorTimeout As TimeSpan?

#End Region

#Region " Properties "

    Public Property fldOperatorCode() As Short
        Get
            Return m_shtfldOperatorCode
        End Get
        Set(ByVal value As Short)
            ' Changing the code raises the event but, unlike every other setter, leaves
            ' m_blnIsDirty as it is. An existing record whose only change is its code is therefore
            ' skipped by Save and uploaded with a False modified flag. A new record still sends
            ' its code in the INSERT.
            If Not Object.Equals(m_shtfldOperatorCode, value) Then
                m_shtfldOperatorCode = value
                RaisePropertyChanged("fldOperatorCode")
            End If
        End Set
    End Property

    Public Property fldOperatorName() As String
        Get
            Return m_strfldOperatorName
        End Get
        Set(ByVal value As String)
            ' Object.Equals treats two Nothing values as equal and compares strings by value, so
            ' assigning the same text again neither marks the record dirty nor raises the event.
            If Not Object.Equals(m_strfldOperatorName, value) Then
                m_strfldOperatorName = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldOperatorName")
            End If
        End Set
    End Property

    Public Property fldOperatorPassword() As String
        Get
            Return m_strfldOperatorPassword
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strfldOperatorPassword, value) Then
                m_strfldOperatorPassword = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldOperatorPassword")
            End If
        End Set
    End Property

    Public Property fldOperatorMaster() As Boolean
        Get
            Return m_blnfldOperatorMaster
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(m_blnfldOperatorMaster, value) Then
                m_blnfldOperatorMaster = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldOperatorMaster")
            End If
        End Set
    End Property

    Public Property fldOperatorActive() As Boolean
        Get
            Return m_blnfldOperatorActive
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(m_blnfldOperatorActive, value) Then
                m_blnfldOperatorActive = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldOperatorActive")
            End If
        End Set
    End Property

    Public Property fldOperatorDomainUser() As String
        Get
            Return m_strfldOperatorDomainUser
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strfldOperatorDomainUser, value) Then
                m_strfldOperatorDomainUser = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldOperatorDomainUser")
            End If
        End Set
    End Property

    Public Property fldOperatorMSAGraderCode() As String
        Get
            Return m_strfldOperatorMSAGraderCode
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strfldOperatorMSAGraderCode, value) Then
                m_strfldOperatorMSAGraderCode = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldOperatorMSAGraderCode")
            End If
        End Set
    End Property

    Public Property fldOperatorDomainIdentifier() As String
        Get
            Return m_strfldOperatorDomainIdentifier
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strfldOperatorDomainIdentifier, value) Then
                m_strfldOperatorDomainIdentifier = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldOperatorDomainIdentifier")
            End If
        End Set
    End Property

    Public Property fldOperatorTimeoutMinutes() As Integer?
        Get
            Return m_intfldOperatorTimeoutMinutes
        End Get
        Set(ByVal value As Integer?)
            ' The values are boxed for Object.Equals, so 5 replacing 5 counts as no change, while
            ' Nothing replacing 0 or 0 replacing Nothing counts as a change and marks the record
            ' dirty.
            If Not Object.Equals(m_intfldOperatorTimeoutMinutes, value) Then
                m_intfldOperatorTimeoutMinutes = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldOperatorTimeoutMinutes")
            End If
        End Set
    End Property

    Public Property OperatorPreviledge() As Guid?
        Get
            Return m_gOperatorPreviledge
        End Get
        Set(ByVal value As Guid?)
            If Not Object.Equals(m_gOperatorPreviledge, value) Then
                m_gOperatorPreviledge = value
                m_blnIsDirty = True
                RaisePropertyChanged("OperatorPreviledge")
            End If
        End Set
    End Property

    Public Property OperatorBarcode() As String
        Get
            Return m_strOperatorBarcode
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strOperatorBarcode, value) Then
                m_strOperatorBarcode = value
                m_blnIsDirty = True
                RaisePropertyChanged("OperatorBarcode")
            End If
        End Set
    End Property

    Public Property OperatorTimeout() As TimeSpan?
        Get
            Return m_tsOperatorTimeout
        End Get
        Set(ByVal value As TimeSpan?)
            If Not Object.Equals(m_tsOperatorTimeout, value) Then
                m_tsOperatorTimeout = value
                m_blnIsDirty = True
                RaisePropertyChanged("OperatorTimeout")
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Bracketed column names in the same order as the SELECT list in CreateSelect, which is also
    ''' the ordinal order that the protected reader constructor reads.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields() As String = {
        "[fldOperatorCode]",
        "[fldOperatorName]",
        "[fldOperatorPassword]",
        "[fldOperatorMaster]",
        "[fldOperatorActive]",
        "[fldOperatorDomainUser]",
        "[fldOperatorMSAGraderCode]",
        "[fldOperatorDomainIdentifier]",
        "[fldOperatorTimeoutMinutes]",
        "[OperatorPreviledge]",
        "[OperatorBarcode]",
        "[OperatorTimeout]"
    }

#Region " Constructors "

    ''' <summary>
    ''' A record built here counts as new. Its first Save inserts it, and Delete does nothing until
    ''' it has been saved. The dirty flag starts False and becomes True only when a setter other
    ''' than the code's changes a value.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads by fixed positions 0 to 11, so the reader must come from a command whose column list
    ''' has the order used in CreateSelect. Name, master and active are cast without a DBNull check
    ''' and need non-null values. The other columns turn DBNull into Nothing or an empty nullable.
    ''' Both flags stay False, so the record is treated as existing and unchanged.
    ''' </summary>
    Protected Sub New(ByVal drReader As SqlDataReader)
        m_shtfldOperatorCode = CType(drReader(0), Short)
        m_strfldOperatorName = CType(drReader(1), String)
        m_strfldOperatorPassword = CType(If(drReader.IsDBNull(2), Nothing, drReader(2)), String)
        m_blnfldOperatorMaster = CType(drReader(3), Boolean)
        m_blnfldOperatorActive = CType(drReader(4), Boolean)
        m_strfldOperatorDomainUser = CType(If(drReader.IsDBNull(5), Nothing, drReader(5)), String)
        m_strfldOperatorMSAGraderCode = CType(If(drReader.IsDBNull(6), Nothing, drReader(6)), String)
        m_strfldOperatorDomainIdentifier = CType(If(drReader.IsDBNull(7), Nothing, drReader(7)), String)
        ' For example, a NULL in column 8 gives an empty Integer?, and a stored 15 gives 15.
        m_intfldOperatorTimeoutMinutes = If(drReader.IsDBNull(8), New Integer?(), New Integer?(CType(drReader(8), Integer)))
        m_gOperatorPreviledge = If(drReader.IsDBNull(9), New Guid?(), New Guid?(CType(drReader(9), Guid)))
        m_strOperatorBarcode = CType(If(drReader.IsDBNull(10), Nothing, drReader(10)), String)
        m_tsOperatorTimeout = If(drReader.IsDBNull(11), New TimeSpan?(), New TimeSpan?(CType(drReader(11), TimeSpan)))
    End Sub

    ''' <summary>
    ''' Reads by positions that Ordinals looked up by column name, so the query may order or leave
    ''' out columns freely. An ordinal of -1 means the column is absent, and that field keeps its
    ''' default (0, False or Nothing). Example: a reader holding only fldOperatorCode and
    ''' fldOperatorName gives ordinals 0 and 1 and -1 for the rest, so only those two fields are
    ''' set. The flags stay False here too.
    ''' </summary>
    Public Sub New(ByVal drReader As SqlDataReader, ByVal oOrdinals As Ordinals)
        If oOrdinals.FieldfldOperatorCode > -1 Then
            m_shtfldOperatorCode = CType(drReader(oOrdinals.FieldfldOperatorCode), Short)
        End If
        If oOrdinals.FieldfldOperatorName > -1 Then
            m_strfldOperatorName = CType(drReader(oOrdinals.FieldfldOperatorName), String)
        End If
        If oOrdinals.FieldfldOperatorPassword > -1 Then
            m_strfldOperatorPassword = CType(If(drReader.IsDBNull(oOrdinals.FieldfldOperatorPassword), Nothing, drReader(oOrdinals.FieldfldOperatorPassword)), String)
        End If
        If oOrdinals.FieldfldOperatorMaster > -1 Then
            m_blnfldOperatorMaster = CType(drReader(oOrdinals.FieldfldOperatorMaster), Boolean)
        End If
        If oOrdinals.FieldfldOperatorActive > -1 Then
            m_blnfldOperatorActive = CType(drReader(oOrdinals.FieldfldOperatorActive), Boolean)
        End If
        If oOrdinals.FieldfldOperatorDomainUser > -1 Then
            m_strfldOperatorDomainUser = CType(If(drReader.IsDBNull(oOrdinals.FieldfldOperatorDomainUser), Nothing, drReader(oOrdinals.FieldfldOperatorDomainUser)), String)
        End If
        If oOrdinals.FieldfldOperatorMSAGraderCode > -1 Then
            m_strfldOperatorMSAGraderCode = CType(If(drReader.IsDBNull(oOrdinals.FieldfldOperatorMSAGraderCode), Nothing, drReader(oOrdinals.FieldfldOperatorMSAGraderCode)), String)
        End If
        If oOrdinals.FieldfldOperatorDomainIdentifier > -1 Then
            m_strfldOperatorDomainIdentifier = CType(If(drReader.IsDBNull(oOrdinals.FieldfldOperatorDomainIdentifier), Nothing, drReader(oOrdinals.FieldfldOperatorDomainIdentifier)), String)
        End If
        If oOrdinals.FieldfldOperatorTimeoutMinutes > -1 Then
            m_intfldOperatorTimeoutMinutes = If(drReader.IsDBNull(oOrdinals.FieldfldOperatorTimeoutMinutes), New Integer?(), New Integer?(CType(drReader(oOrdinals.FieldfldOperatorTimeoutMinutes), Integer)))
        End If
        If oOrdinals.FieldOperatorPreviledge > -1 Then
            m_gOperatorPreviledge = If(drReader.IsDBNull(oOrdinals.FieldOperatorPreviledge), New Guid?(), New Guid?(CType(drReader(oOrdinals.FieldOperatorPreviledge), Guid)))
        End If
        If oOrdinals.FieldOperatorBarcode > -1 Then
            m_strOperatorBarcode = CType(If(drReader.IsDBNull(oOrdinals.FieldOperatorBarcode), Nothing, drReader(oOrdinals.FieldOperatorBarcode)), String)
        End If
        If oOrdinals.FieldOperatorTimeout > -1 Then
            m_tsOperatorTimeout = If(drReader.IsDBNull(oOrdinals.FieldOperatorTimeout), New TimeSpan?(), New TimeSpan?(CType(drReader(oOrdinals.FieldOperatorTimeout), TimeSpan)))
        End If
    End Sub

#End Region

#Region " Changes Tracking "

    ''' <summary>
    ''' Set True only by the public constructor. It is cleared after a successful single Save or
    ''' bulk merge. It decides INSERT versus UPDATE in Save, and it makes Delete skip the database.
    ''' </summary>
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by each setter except the code's, and cleared by Save and the bulk merges. Its value is
    ''' copied into the __MODIFIED__ column, so the MERGE updates only the rows whose records were
    ''' changed.
    ''' </summary>
    Private m_blnIsDirty As Boolean

#End Region

#Region " Internal Methods "

    ''' <summary>
    ''' Shared by all setters. Each setter stores the field before calling this, so an exception
    ''' thrown by a handler leaves the new value in place.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

    ''' <summary>
    ''' Fills the parameters by position, so the order must match the Parameters.Add calls in
    ''' CreateInsert. Strings are cast to Object so that If can fall back to DBNull.Value when they
    ''' are Nothing. Nullable values become their value or DBNull.Value. Example: a password of
    ''' Nothing sends DBNull.Value, and a TimeoutMinutes of 10 sends 10.
    ''' </summary>
    Protected Sub SetParamsInsert(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_shtfldOperatorCode
        scCommand.Parameters(1).Value = m_strfldOperatorName
        scCommand.Parameters(2).Value = If(CType(m_strfldOperatorPassword, Object), DBNull.Value)
        scCommand.Parameters(3).Value = m_blnfldOperatorMaster
        scCommand.Parameters(4).Value = m_blnfldOperatorActive
        scCommand.Parameters(5).Value = If(CType(m_strfldOperatorDomainUser, Object), DBNull.Value)
        scCommand.Parameters(6).Value = If(CType(m_strfldOperatorMSAGraderCode, Object), DBNull.Value)
        scCommand.Parameters(7).Value = If(CType(m_strfldOperatorDomainIdentifier, Object), DBNull.Value)
        scCommand.Parameters(8).Value = If(m_intfldOperatorTimeoutMinutes, CType(DBNull.Value, Object))
        scCommand.Parameters(9).Value = If(m_gOperatorPreviledge, CType(DBNull.Value, Object))
        scCommand.Parameters(10).Value = If(CType(m_strOperatorBarcode, Object), DBNull.Value)
        scCommand.Parameters(11).Value = If(m_tsOperatorTimeout, CType(DBNull.Value, Object))
    End Sub

    ''' <summary>
    ''' Positions follow CreateUpdate's parameter list. Index 0 is the code, which the UPDATE uses
    ''' only in its WHERE clause, so the row that gets written is found by the code the object holds
    ''' now.
    ''' </summary>
    Protected Sub SetParamsUpdate(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_shtfldOperatorCode
        scCommand.Parameters(1).Value = m_strfldOperatorName
        scCommand.Parameters(2).Value = If(CType(m_strfldOperatorPassword, Object), DBNull.Value)
        scCommand.Parameters(3).Value = m_blnfldOperatorMaster
        scCommand.Parameters(4).Value = m_blnfldOperatorActive
        scCommand.Parameters(5).Value = If(CType(m_strfldOperatorDomainUser, Object), DBNull.Value)
        scCommand.Parameters(6).Value = If(CType(m_strfldOperatorMSAGraderCode, Object), DBNull.Value)
        scCommand.Parameters(7).Value = If(CType(m_strfldOperatorDomainIdentifier, Object), DBNull.Value)
        scCommand.Parameters(8).Value = If(m_intfldOperatorTimeoutMinutes, CType(DBNull.Value, Object))
        scCommand.Parameters(9).Value = If(m_gOperatorPreviledge, CType(DBNull.Value, Object))
        scCommand.Parameters(10).Value = If(CType(m_strOperatorBarcode, Object), DBNull.Value)
        scCommand.Parameters(11).Value = If(m_tsOperatorTimeout, CType(DBNull.Value, Object))
    End Sub

    Protected Sub SetParamsDelete(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_shtfldOperatorCode
    End Sub

    ''' <summary>
    ''' Fills one upload row in the column order of CreateBulkMergeTable, converting Nothing to
    ''' DBNull.Value the same way the parameter setters do.
    ''' </summary>
    Protected Sub SetRowMerge(ByVal drRow As DataRow)
        drRow(0) = m_shtfldOperatorCode
        drRow(1) = m_strfldOperatorName
        drRow(2) = If(CType(m_strfldOperatorPassword, Object), DBNull.Value)
        drRow(3) = m_blnfldOperatorMaster
        drRow(4) = m_blnfldOperatorActive
        drRow(5) = If(CType(m_strfldOperatorDomainUser, Object), DBNull.Value)
        drRow(6) = If(CType(m_strfldOperatorMSAGraderCode, Object), DBNull.Value)
        drRow(7) = If(CType(m_strfldOperatorDomainIdentifier, Object), DBNull.Value)
        drRow(8) = If(m_intfldOperatorTimeoutMinutes, CType(DBNull.Value, Object))
        drRow(9) = If(m_gOperatorPreviledge, CType(DBNull.Value, Object))
        drRow(10) = If(CType(m_strOperatorBarcode, Object), DBNull.Value)
        drRow(11) = If(m_tsOperatorTimeout, CType(DBNull.Value, Object))
        ' Index 12 is the __MODIFIED__ column that the MERGE's update branch tests. A new record
        ' never changed through a setter carries False here, which does not matter for an insert
        ' but keeps a matching existing row from being updated.
        drRow(12) = m_blnIsDirty
    End Sub

    ''' <summary>
    ''' Delete uploads carry only the key, which fits the one-column table from
    ''' CreateBulkDeleteTable.
    ''' </summary>
    Protected Sub SetRowDelete(ByVal drRow As DataRow)
        drRow(0) = m_shtfldOperatorCode
    End Sub

#End Region

#Region " Exposed Methods "

    ''' <summary>
    ''' Counts every row of [Operator] without a filter. COUNT(*) returns an int, so the scalar
    ''' casts straight to Integer.
    ''' </summary>
    Public Shared Function GetCount(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Using scCommand As SqlCommand = DbPcsOperator.CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CType(DbPcsOperator.LoadFromScalar(scCommand), Integer)
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows, unfiltered and unsorted, so the list order is whatever the server returns.
    ''' An empty table gives an empty list, not Nothing.
    ''' </summary>
    Public Shared Function LoadAll(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsOperator)
        Using scCommand As SqlCommand = DbPcsOperator.CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return DbPcsOperator.LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Returns Nothing when no row has the code. If several rows did, only the first one read is
    ''' used.
    ''' </summary>
    Public Shared Function LoadByID(
        ByVal shtfldOperatorCode As Short,
        ByVal scConnection As SqlConnection,
        Optional ByVal stTransaction As SqlTransaction = Nothing
    ) As DbPcsOperator
        Using scCommand As SqlCommand = DbPcsOperator.CreateSelect(New String() {
                "[fldOperatorCode] = @fldOperatorCode"},
                New SqlParameter() {
                    CreateParam("@fldOperatorCode", SqlDbType.SmallInt, shtfldOperatorCode)},
                Nothing, scConnection, stTransaction)
            Return DbPcsOperator.LoadFromCommand(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Chooses the statement from the flags: a new record is inserted, an existing dirty record is
    ''' updated, and an existing clean record is skipped with no round trip. The flags are cleared
    ''' only after ExecuteNonQuery returns, so after an exception the record keeps its state and a
    ''' retry sends the same statement. The affected row count is not read, so an UPDATE that
    ''' matches no row still clears the flags.
    ''' </summary>
    Public Sub Save(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        If m_blnIsNew Then
            Using scCommand As SqlCommand = DbPcsOperator.CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                scCommand.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            Using scCommand As SqlCommand = DbPcsOperator.CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCommand)
                scCommand.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Sub

    ''' <summary>
    ''' A record that was never saved has no row, so nothing is sent. Otherwise the row with the
    ''' held code is deleted, and the flags are left as they are. Because the record no longer
    ''' counts as new, a later Save never re-inserts it.
    ''' </summary>
    Public Sub Delete(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        If m_blnIsNew Then
            Exit Sub
        End If
        Using scCommand As SqlCommand = DbPcsOperator.CreateDelete(scConnection, stTransaction)
            SetParamsDelete(scCommand)
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Uploads only the records that are new or dirty, then merges with insert and update on and
    ''' delete off, so rows absent from the list stay in the table. Example: out of five records
    ''' where one is new and one is dirty, two are uploaded, and the result could be Inserted 1 and
    ''' Updated 1. An empty selection still creates, fills and drops #Source, and it returns all
    ''' zeros.
    ''' </summary>
    Public Shared Function Save(
        ByVal lstRecords As List(Of DbPcsOperator),
        ByVal scConnection As SqlConnection,
        Optional ByVal stTransaction As SqlTransaction = Nothing
    ) As Changes
        Dim lnkRecords As New LinkedList(Of DbPcsOperator)()
        For Each objRecord As DbPcsOperator In lstRecords
            ' Clean existing records are skipped here. They are not uploaded, and because
            ' BulkMerge clears flags only for the records it receives, their flags are not
            ' touched.
            If objRecord.m_blnIsNew OrElse objRecord.m_blnIsDirty Then
                lnkRecords.AddLast(objRecord)
            End If
        Next
        Return BulkMerge(lnkRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Uploads every record, clean ones included, and turns on delete as well, so afterwards the
    ''' table holds only the codes in the list. Unmatched source rows are inserted, matched rows
    ''' flagged as modified are updated, and table rows whose code is not in the list are deleted.
    ''' Example: table codes 1, 2 and 3 with a list holding a clean 2 and a new 4 give Inserted 1,
    ''' Updated 0, Deleted 2 and Total 3. An empty list deletes every row.
    ''' </summary>
    Public Shared Function Sync(
        ByVal lstRecords As List(Of DbPcsOperator),
        ByVal scConnection As SqlConnection,
        Optional ByVal stTransaction As SqlTransaction = Nothing
    ) As Changes
        Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Deletes by key in one statement and returns the server's affected row count. That count can
    ''' be lower than the list length when some codes are not in the table or when a code appears
    ''' twice in the list.
    ''' </summary>
    Public Shared Function Delete(
        ByVal lstRecords As List(Of DbPcsOperator),
        ByVal scConnection As SqlConnection,
        Optional ByVal stTransaction As SqlTransaction = Nothing
    ) As Integer
        Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

#End Region

#Region " Bulk Merge "

    ''' <summary>
    ''' Steps, in order: create #Source, bulk copy the records into it, run the MERGE and count its
    ''' output, then drop #Source. A failure while creating #Source happens before the Try, so it
    ''' propagates at once and there is nothing to drop. Any later exception is held and thrown
    ''' again, as the same exception object, after the Finally has run.
    ''' </summary>
    Protected Shared Function BulkMerge(
        ByVal atRecords As DbPcsOperator(),
        ByVal blnInsert As Boolean,
        ByVal blnUpdate As Boolean,
        ByVal blnDelete As Boolean,
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction
    ) As Changes
        Dim objChanges As Changes
        Dim objError As Exception = Nothing
        CreateMergeSourceTempTable(scConnection, stTransaction)

        Try
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

            Using scMerge As SqlCommand = DbPcsOperator.CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                objChanges = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using

        Catch ex As Exception
            objError = ex
        Finally
            ' Without a transaction the drop always runs, even after an error. With a transaction
            ' it runs only on success, so a failure inside a transaction leaves #Source in place
            ' on that connection.
            If objError Is Nothing OrElse stTransaction Is Nothing Then DbPcsOperator.DropSourceTempTable(scConnection, stTransaction)
        End Try

        ' Thrown again only after the cleanup. The record flags below are not changed on failure,
        ' so the same list can be submitted again.
        If objError IsNot Nothing Then Throw objError

        ' Clears the flags of every record passed in. This includes matched records that the MERGE
        ' skipped because their modified flag was False.
        For Each objRecord As DbPcsOperator In atRecords
            objRecord.m_blnIsNew = False
            objRecord.m_blnIsDirty = False
        Next

        Return objChanges
    End Function

    ''' <summary>
    ''' Follows the same create, upload, run and drop pattern as BulkMerge, but with the one-column
    ''' #Source and a joined DELETE in place of the MERGE. Nothing on the records changes, so
    ''' deleted objects keep their flags.
    ''' </summary>
    Protected Shared Function BulkDelete(
        ByVal atRecords As DbPcsOperator(),
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction
    ) As Integer
        Dim intAffectedRows As Integer
        Dim objRow As DataRow
        Dim objError As Exception = Nothing
        DbPcsOperator.CreateDeleteSourceTempTable(scConnection, stTransaction)

        Try
            Using datUpload As DataTable = DbPcsOperator.CreateBulkDeleteTable()
                For Each objRecord As DbPcsOperator In atRecords
                    objRow = datUpload.NewRow()
                    objRecord.SetRowDelete(objRow)
                    datUpload.Rows.Add(objRow)
                Next

                ' The copy must use the same connection and transaction as the CREATE TABLE,
                ' because #Source exists only in that connection's session. Columns are mapped by
                ' name, so the DataTable's column order need not follow the temp table's.
                Using oCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    oCopy.DestinationTableName = "#Source"

                    For Each objColumn As DataColumn In datUpload.Columns
                        oCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(objColumn.ColumnName, objColumn.ColumnName))
                    Next

                    oCopy.WriteToServer(datUpload)
                End Using
            End Using

            Using scMerge As SqlCommand = DbPcsOperator.CreateBulkDelete(
                scConnection,
                stTransaction
            )
                ' The joined DELETE counts each deleted table row once, however many source rows
                ' matched it.
                intAffectedRows = scMerge.ExecuteNonQuery()
            End Using

        Catch ex As Exception
            objError = ex
        Finally
            If objError Is Nothing OrElse stTransaction Is Nothing Then DbPcsOperator.DropSourceTempTable(scConnection, stTransaction)
        End Try

        If objError IsNot Nothing Then Throw objError

        Return intAffectedRows
    End Function

    ''' <summary>
    ''' Reads the rows of the MERGE batch's final SELECT, whose first column holds the $action text,
    ''' and counts them by kind. Any other text would be ignored. Example: output rows INSERT,
    ''' UPDATE, INSERT give Changes(2, 1, 0) with Total 3.
    ''' </summary>
    Protected Shared Function ProcessMerge(
        ByVal atRecords As DbPcsOperator(),
        ByVal scMerge As SqlCommand,
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction
    ) As Changes
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer
        ' The DECLARE and the MERGE with OUTPUT INTO return no result set of their own, so the
        ' reader's rows are those of SELECT * FROM @Output.
        Using datReader As SqlDataReader = scMerge.ExecuteReader
            Try
                Do While datReader.Read
                    ' $action returns INSERT, UPDATE or DELETE in upper case. Lower-casing with
                    ' the invariant culture makes the match independent of both case and the
                    ' current culture.
                    Select Case CType(datReader(0), String).ToLowerInvariant()
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                Loop
            Finally
                datReader.Close()
            End Try
        End Using
        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Builds an in-memory table with one row per record through SetRowMerge, then bulk copies it
    ''' into #Source. Only the DataTable's thirteen columns are mapped, so the server fills
    ''' __RecordIndex__ itself through its IDENTITY.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(
        ByVal atRecords As DbPcsOperator(),
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction
    )
        Dim objRow As DataRow
        Using tblSource As DataTable = DbPcsOperator.CreateBulkMergeTable()
            For Each objRecord As DbPcsOperator In atRecords
                objRow = tblSource.NewRow()
                objRecord.SetRowMerge(objRow)
                tblSource.Rows.Add(objRow)
            Next

            Using oCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                oCopy.DestinationTableName = "#Source"

                For Each objColumn As DataColumn In tblSource.Columns
                    oCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(objColumn.ColumnName, objColumn.ColumnName))
                Next

                oCopy.WriteToServer(tblSource)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' #Source is a session temp table, so it must be created on the same connection that later
    ''' bulk copies and merges. Text columns are VARCHAR(MAX). __RecordIndex__ is IDENTITY(0, 1) and
    ''' appears in the MERGE OUTPUT. __MODIFIED__ is NOT NULL, and SetRowMerge always supplies it.
    ''' The CREATE fails if #Source still exists on the connection.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction
    )
        Dim strSQL As String = "CREATE TABLE [#Source] ([fldOperatorCode] SMALLINT, [fldOperatorName] VARCHAR(MAX), [fldOperatorPassword] VARCHAR(MAX), [fldOperatorMaster] BIT, [fldOperatorActive] BIT, [fldOperatorDomainUser] VARCHAR(MAX), [fldOperatorMSAGraderCode] VARCHAR(MAX), [fldOperatorDomainIdentifier] VARCHAR(MAX), [fldOperatorTimeoutMinutes] INT, [OperatorPreviledge] UNIQUEIDENTIFIER, [OperatorBarcode] VARCHAR(MAX), [OperatorTimeout] TIME(7), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        Using scCreate As New SqlCommand(strSQL, scConnection, stTransaction)
            scCreate.CommandTimeout = DbPcsOperator.SQLTIMEOUT
            scCreate.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Key-only form of the temp table for BulkDelete. It uses the same #Source name, so a merge
    ''' and a delete cannot have their temp tables on one connection at the same time.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction
    )
        Dim strSQL As String = "CREATE TABLE [#Source] ([fldOperatorCode] SMALLINT)"
        Using scCreate As New SqlCommand(strSQL, scConnection, stTransaction)
            scCreate.CommandTimeout = DbPcsOperator.SQLTIMEOUT
            scCreate.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Drops whichever form of #Source exists. It serves both the merge path and the delete path.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction
    )
        Dim strSQL As String = "DROP TABLE [#Source]"
        Using scDrop As New SqlCommand(strSQL, scConnection, stTransaction)
            scDrop.CommandTimeout = DbPcsOperator.SQLTIMEOUT
            scDrop.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Column names must equal the temp table's names, because SqlBulkCopy maps by name. The column
    ''' order matches SetRowMerge's indexes 0 to 12. The table name is not used by the copy, whose
    ''' destination is set separately.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim datTable As New DataTable("Operator")
        With datTable.Columns
            .Add("fldOperatorCode", GetType(Short))
            .Add("fldOperatorName", GetType(String))
            .Add("fldOperatorPassword", GetType(String))
            .Add("fldOperatorMaster", GetType(Boolean))
            .Add("fldOperatorActive", GetType(Boolean))
            .Add("fldOperatorDomainUser", GetType(String))
            .Add("fldOperatorMSAGraderCode", GetType(String))
            .Add("fldOperatorDomainIdentifier", GetType(String))
            .Add("fldOperatorTimeoutMinutes", GetType(Integer))
            .Add("OperatorPreviledge", GetType(Guid))
            .Add("OperatorBarcode", GetType(String))
            .Add("OperatorTimeout", GetType(TimeSpan))
            .Add(DbPcsOperator.BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        End With
        Return datTable
    End Function

    ''' <summary>
    ''' One key column, named and typed to match the table from CreateDeleteSourceTempTable.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim datTable As New DataTable("Operator")
        With datTable.Columns
            .Add("fldOperatorCode", GetType(Short))
        End With
        Return datTable
    End Function

    ''' <summary>
    ''' Returns the raw first column of the first row, or Nothing when there is no row. Callers cast
    ''' the result.
    ''' </summary>
    Protected Shared Function LoadFromScalar(ByVal scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar()
    End Function

    ''' <summary>
    ''' Builds a record from the first row only, using the positional constructor. Returns Nothing
    ''' when the command gives no rows. Any further rows are not read.
    ''' </summary>
    Protected Shared Function LoadFromCommand(ByVal scCommand As SqlCommand) As DbPcsOperator
        Dim objRecord As DbPcsOperator = Nothing
        Using datReader As SqlDataReader = scCommand.ExecuteReader
            Try
                If datReader.Read Then objRecord = New DbPcsOperator(datReader)
            Finally
                datReader.Close()
            End Try
        End Using
        Return objRecord
    End Function

    ''' <summary>
    ''' Builds one record per row with the positional constructor, so the command's column list must
    ''' follow CreateSelect's order.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlCommand) As List(Of DbPcsOperator)
        Dim lstRecords As New List(Of DbPcsOperator)
        Using datReader As SqlDataReader = scCommand.ExecuteReader
            Try
                Do While datReader.Read
                    lstRecords.Add(New DbPcsOperator(datReader))
                Loop
            Finally
                datReader.Close()
            End Try
        End Using
        Return lstRecords
    End Function

    ''' <summary>
    ''' The SQL type is set explicitly, so the value is sent as that type rather than one inferred
    ''' from objValue.
    ''' </summary>
    Protected Shared Function CreateParam(ByVal strName As String, ByVal sdtType As SqlDbType, ByVal objValue As Object) As SqlParameter
        Return New SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function

    Protected Shared Function CreateCount(
        ByVal astrWhere As String(),
        ByVal aspParams As SqlParameter(),
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction
    ) As SqlCommand
        Dim oSQL As New StringBuilder("SELECT COUNT(*)" & vbNewLine & "FROM [Operator]")
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            oSQL.Append(vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")")
        End If
        Dim scCommand As New SqlCommand(oSQL.ToString(), scConnection, stTransaction)
        scCommand.CommandTimeout = DbPcsOperator.SQLTIMEOUT
        If (aspParams IsNot Nothing) AndAlso (aspParams.Length > 0) Then
            scCommand.Parameters.AddRange(aspParams)
        End If
        Return scCommand
    End Function

    ''' <summary>
    ''' Overload without a row limit. Passing -1 leaves out TOP, so every matching row is selected.
    ''' </summary>
    Protected Shared Function CreateSelect(
        ByVal astrWhere As String(),
        ByVal aspParams As SqlParameter(),
        ByVal astrSort As String(),
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction
    ) As SqlCommand
        Return DbPcsOperator.CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' A negative intLimit leaves out TOP, while 0 or more adds TOP (n), so 0 returns no rows.
    ''' Example: a limit of 5, where {"[fldOperatorActive] = 1"} and sort {"[fldOperatorName]"} give
    ''' SELECT TOP (5) with the twelve columns FROM [Operator] WHERE ([fldOperatorActive] = 1) ORDER
    ''' BY [fldOperatorName]. Sort entries are joined with commas as plain text and may include ASC
    ''' or DESC.
    ''' </summary>
    Protected Shared Function CreateSelect(
        ByVal astrWhere As String(),
        ByVal aspParams As SqlParameter(),
        ByVal astrSort As String(),
        ByVal intLimit As Integer,
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction
    ) As SqlCommand
        Dim oSQL As New StringBuilder()
        If intLimit < 0 Then
            oSQL.Append("SELECT ")
        Else
            oSQL.Append("SELECT TOP (" & intLimit & ") ")
        End If
        ' The positional reader constructor and EscapedSelectFields rely on this column order.
        oSQL.Append("[fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode], [OperatorTimeout]" & vbNewLine & "FROM [Operator]")
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            oSQL.Append(vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")")
        End If
        If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then
            oSQL.Append(vbNewLine & "ORDER BY " & String.Join(", ", astrSort))
        End If
        Dim scCommand As New SqlCommand(oSQL.ToString(), scConnection, stTransaction)
        scCommand.CommandTimeout = DbPcsOperator.SQLTIMEOUT
        If (aspParams IsNot Nothing) AndAlso (aspParams.Length > 0) Then
            scCommand.Parameters.AddRange(aspParams)
        End If
        Return scCommand
    End Function

    ''' <summary>
    ''' Parameter positions 0 to 11 follow the column order and are filled by index in
    ''' SetParamsInsert. The VarChar parameters are given no size here, so SqlClient sizes them from
    ''' each value. The caller owns the returned command and disposes it with Using.
    ''' </summary>
    Protected Shared Function CreateInsert(
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction
    ) As SqlCommand
        Dim strSQL As String = "INSERT INTO [Operator] ([fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode], [OperatorTimeout])" & vbNewLine & "VALUES (@fldOperatorCode, @fldOperatorName, @fldOperatorPassword, @fldOperatorMaster, @fldOperatorActive, @fldOperatorDomainUser, @fldOperatorMSAGraderCode, @fldOperatorDomainIdentifier, @fldOperatorTimeoutMinutes, @OperatorPreviledge, @OperatorBarcode, @OperatorTimeout)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = DbPcsOperator.SQLTIMEOUT
        With scCommand.Parameters
            .Add("@fldOperatorCode", SqlDbType.SmallInt)
            .Add("@fldOperatorName", SqlDbType.VarChar)
            .Add("@fldOperatorPassword", SqlDbType.VarChar)
            .Add("@fldOperatorMaster", SqlDbType.Bit)
            .Add("@fldOperatorActive", SqlDbType.Bit)
            .Add("@fldOperatorDomainUser", SqlDbType.VarChar)
            .Add("@fldOperatorMSAGraderCode", SqlDbType.VarChar)
            .Add("@fldOperatorDomainIdentifier", SqlDbType.VarChar)
            .Add("@fldOperatorTimeoutMinutes", SqlDbType.Int)
            .Add("@OperatorPreviledge", SqlDbType.UniqueIdentifier)
            .Add("@OperatorBarcode", SqlDbType.VarChar)
            .Add("@OperatorTimeout", SqlDbType.Time)
        End With
        Return scCommand
    End Function

    ''' <summary>
    ''' Every column except the key is overwritten, whether or not its value changed. The key is
    ''' used only in the WHERE clause. Parameter 0 is the key, as SetParamsUpdate expects.
    ''' </summary>
    Protected Shared Function CreateUpdate(
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction
    ) As SqlCommand
        Dim strSQL As String = "UPDATE [Operator]" & vbNewLine & "SET [fldOperatorName] = @fldOperatorName, [fldOperatorPassword] = @fldOperatorPassword, [fldOperatorMaster] = @fldOperatorMaster, [fldOperatorActive] = @fldOperatorActive, [fldOperatorDomainUser] = @fldOperatorDomainUser, [fldOperatorMSAGraderCode] = @fldOperatorMSAGraderCode, [fldOperatorDomainIdentifier] = @fldOperatorDomainIdentifier, [fldOperatorTimeoutMinutes] = @fldOperatorTimeoutMinutes, [OperatorPreviledge] = @OperatorPreviledge, [OperatorBarcode] = @OperatorBarcode, [OperatorTimeout] = @OperatorTimeout" & vbNewLine & "WHERE ([fldOperatorCode] = @fldOperatorCode)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = DbPcsOperator.SQLTIMEOUT
        With scCommand.Parameters
            .Add("@fldOperatorCode", SqlDbType.SmallInt)
            .Add("@fldOperatorName", SqlDbType.VarChar)
            .Add("@fldOperatorPassword", SqlDbType.VarChar)
            .Add("@fldOperatorMaster", SqlDbType.Bit)
            .Add("@fldOperatorActive", SqlDbType.Bit)
            .Add("@fldOperatorDomainUser", SqlDbType.VarChar)
            .Add("@fldOperatorMSAGraderCode", SqlDbType.VarChar)
            .Add("@fldOperatorDomainIdentifier", SqlDbType.VarChar)
            .Add("@fldOperatorTimeoutMinutes", SqlDbType.Int)
            .Add("@OperatorPreviledge", SqlDbType.UniqueIdentifier)
            .Add("@OperatorBarcode", SqlDbType.VarChar)
            .Add("@OperatorTimeout", SqlDbType.Time)
        End With
        Return scCommand
    End Function

    ''' <summary>
    ''' Deletes the rows whose code equals the parameter. The command is returned for the caller to
    ''' fill and dispose.
    ''' </summary>
    Protected Shared Function CreateDelete(
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction
    ) As SqlCommand
        Dim strSQL As String = "DELETE FROM [Operator]" & vbNewLine & "WHERE [fldOperatorCode] = @fldOperatorCode"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = DbPcsOperator.SQLTIMEOUT
        With scCommand.Parameters
            .Add("@fldOperatorCode", SqlDbType.SmallInt)
        End With
        Return scCommand
    End Function

    Protected Shared Function CreateBulkMerge(
        ByVal blnInsert As Boolean,
        ByVal blnUpdate As Boolean,
        ByVal blnDelete As Boolean,
        ByVal astrPartitionFields As String(),
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction
    ) As SqlCommand
        Dim strSQL As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbNewLine &
            "MERGE INTO [Operator] AS d" & vbNewLine &
            "USING [#Source] AS s" & vbNewLine &
            "ON (((d.[fldOperatorCode] IS NOT NULL AND s.[fldOperatorCode] IS NOT NULL AND d.[fldOperatorCode] = s.[fldOperatorCode]) OR (d.[fldOperatorCode] IS NULL AND s.[fldOperatorCode] IS NULL)))" & vbNewLine
        ' Partition fields add equality conditions to the match and limit the delete branch. The
        ' callers in this class pass Nothing, so neither condition is added.
        If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
            strSQL &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & DbPcsOperator.EscapeSqlName(strField) & " = s." & DbPcsOperator.EscapeSqlName(strField)).ToArray()) & ")" & vbNewLine
        End If
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbNewLine
            strSQL &= "    THEN INSERT ([fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode], [OperatorTimeout])" & vbNewLine
            strSQL &= "    VALUES (s.[fldOperatorCode], s.[fldOperatorName], s.[fldOperatorPassword], s.[fldOperatorMaster], s.[fldOperatorActive], s.[fldOperatorDomainUser], s.[fldOperatorMSAGraderCode], s.[fldOperatorDomainIdentifier], s.[fldOperatorTimeoutMinutes], s.[OperatorPreviledge], s.[OperatorBarcode], s.[OperatorTimeout])" & vbNewLine
        End If
        If blnDelete Then
            If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
                strSQL &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & DbPcsOperator.EscapeSqlName(strField) & " = @" & strField).ToArray()) & ")" & vbNewLine
            Else
                strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbNewLine
            End If
            strSQL &= "    THEN DELETE" & vbNewLine
        End If
        If blnUpdate Then
            ' Matched rows with __MODIFIED__ = 0 fall through every branch and produce no OUTPUT
            ' row, so they are counted as nothing.
            strSQL &= "WHEN MATCHED AND " & DbPcsOperator.EscapeSqlName(DbPcsOperator.BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine
            strSQL &= "    THEN UPDATE SET d.[fldOperatorName] = s.[fldOperatorName], d.[fldOperatorPassword] = s.[fldOperatorPassword], d.[fldOperatorMaster] = s.[fldOperatorMaster], d.[fldOperatorActive] = s.[fldOperatorActive], d.[fldOperatorDomainUser] = s.[fldOperatorDomainUser], d.[fldOperatorMSAGraderCode] = s.[fldOperatorMSAGraderCode], d.[fldOperatorDomainIdentifier] = s.[fldOperatorDomainIdentifier], d.[fldOperatorTimeoutMinutes] = s.[fldOperatorTimeoutMinutes], d.[OperatorPreviledge] = s.[OperatorPreviledge], d.[OperatorBarcode] = s.[OperatorBarcode], d.[OperatorTimeout] = s.[OperatorTimeout]" & vbNewLine
        End If
        ' The OUTPUT goes into the table variable and is then selected, so ProcessMerge reads one
        ' row per action taken.
        strSQL &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbNewLine
        strSQL &= "SELECT * FROM @Output"
        Return New SqlCommand(strSQL, scConnection, stTransaction) With {
            .CommandTimeout = DbPcsOperator.SQLTIMEOUT
        }
    End Function

    ''' <summary>
    ''' Deletes, in one statement, each table row whose code equals a code in #Source, or is NULL
    ''' where the source code is NULL. There is no OUTPUT, so only the affected row count comes
    ''' back.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction
    ) As SqlCommand
        Dim strSQL As String = "DELETE d" & vbNewLine &
            "FROM [Operator] d" & vbNewLine &
            "INNER JOIN [#Source] s ON (((d.[fldOperatorCode] IS NOT NULL AND s.[fldOperatorCode] IS NOT NULL AND d.[fldOperatorCode] = s.[fldOperatorCode]) OR (d.[fldOperatorCode] IS NULL AND s.[fldOperatorCode] IS NULL)))"
        Return New SqlCommand(strSQL, scConnection, stTransaction) With {
            .CommandTimeout = DbPcsOperator.SQLTIMEOUT
        }
    End Function

    ''' <summary>
    ''' Wraps a name in brackets and doubles any closing bracket inside it. Example: a]b becomes
    ''' [a]]b].
    ''' </summary>
    Protected Shared Function EscapeSqlName(ByVal strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

#End Region

#Region " Additions "

    ''' <summary>
    ''' Same as LoadAll, but only rows with the active bit set. The condition is fixed text with no
    ''' parameter.
    ''' </summary>
    Public Shared Function LoadAllActive(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsOperator)
        Using scCommand As SqlCommand = DbPcsOperator.CreateSelect(New String() {
                "[fldOperatorActive] = 1"},
                Nothing, Nothing, scConnection, stTransaction)
            Return DbPcsOperator.LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Returns Nothing both when the code does not exist and when it exists but is inactive, and
    ''' the result does not show which case applied.
    ''' </summary>
    Public Shared Function LoadByIDActive(
        ByVal shtfldOperatorCode As Short,
        ByVal scConnection As SqlConnection,
        Optional ByVal stTransaction As SqlTransaction = Nothing
    ) As DbPcsOperator
        Using scCommand As SqlCommand = DbPcsOperator.CreateSelect(New String() {
                "[fldOperatorCode] = @fldOperatorCode",
                "[fldOperatorActive] = 1"},
                New SqlParameter() {
                    CreateParam("@fldOperatorCode", SqlDbType.SmallInt, shtfldOperatorCode)},
                Nothing, scConnection, stTransaction)
            Return DbPcsOperator.LoadFromCommand(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' The barcode is compared with = on the server, so case and trailing-space handling follow the
    ''' column's collation. There is no ORDER BY, so when several active rows share a barcode, which
    ''' one is returned is not defined.
    ''' </summary>
    Public Shared Function LoadByBarcodeActive(
        ByVal strBarcode As String,
        ByVal scConnection As SqlConnection,
        Optional ByVal stTransaction As SqlTransaction = Nothing
    ) As DbPcsOperator
        Using scCommand As SqlCommand = DbPcsOperator.CreateSelect(New String() {
                "[OperatorBarcode] = @OperatorBarcode",
                "[fldOperatorActive] = 1"},
                New SqlParameter() {
                    CreateParam("@OperatorBarcode", SqlDbType.VarChar, strBarcode)},
                Nothing, scConnection, stTransaction)
            Return DbPcsOperator.LoadFromCommand(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Loads every full record, then keeps only the code, widened to Integer, as the key and the
    ''' name as the value. A repeated code would make ToDictionary throw ArgumentException.
    ''' </summary>
    Public Shared Function GetDictionary(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Dictionary(Of Integer, String)
        Using scCommand As SqlCommand = DbPcsOperator.CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Dim temp = DbPcsOperator.LoadFromCommandList(scCommand).ToDictionary(
                Function(e) CInt(e.fldOperatorCode), Function(e) e.fldOperatorName)

            Return temp
        End Using
    End Function
#End Region


#Region " Ordinals Class "

    ''' <summary>
    ''' Column positions looked up by name in a reader, for the ordinal-based constructor. A field
    ''' is -1 when its column is missing.
    ''' </summary>
    Public NotInheritable Class Ordinals
        Public FieldfldOperatorCode As Integer
        Public FieldfldOperatorName As Integer
        Public FieldfldOperatorPassword As Integer
        Public FieldfldOperatorMaster As Integer
        Public FieldfldOperatorActive As Integer
        Public FieldfldOperatorDomainUser As Integer
        Public FieldfldOperatorMSAGraderCode As Integer
        Public FieldfldOperatorDomainIdentifier As Integer
        Public FieldfldOperatorTimeoutMinutes As Integer
        Public FieldOperatorPreviledge As Integer
        Public FieldOperatorBarcode As Integer
        Public FieldOperatorTimeout As Integer

        ''' <summary>
        ''' Names are compared lower-cased, so the lookup ignores case, and strFieldPrefix is put in
        ''' front of each expected name. Example: with the prefix "op_", the fldOperatorCode field
        ''' gets the position of a column named op_fldoperatorcode in any case, or -1. If a name
        ''' appears twice, IndexOf gives the first position.
        ''' </summary>
        Public Sub New(ByVal drReader As SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)
            For intIndex As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intIndex).ToLower())
            Next
            FieldfldOperatorCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldOperatorCode").ToLower())
            FieldfldOperatorName = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldOperatorName").ToLower())
            FieldfldOperatorPassword = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldOperatorPassword").ToLower())
            FieldfldOperatorMaster = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldOperatorMaster").ToLower())
            FieldfldOperatorActive = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldOperatorActive").ToLower())
            FieldfldOperatorDomainUser = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldOperatorDomainUser").ToLower())
            FieldfldOperatorMSAGraderCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldOperatorMSAGraderCode").ToLower())
            FieldfldOperatorDomainIdentifier = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldOperatorDomainIdentifier").ToLower())
            FieldfldOperatorTimeoutMinutes = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldOperatorTimeoutMinutes").ToLower())
            FieldOperatorPreviledge = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "OperatorPreviledge").ToLower())
            FieldOperatorBarcode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "OperatorBarcode").ToLower())
            FieldOperatorTimeout = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "OperatorTimeout").ToLower())
        End Sub

    End Class

#End Region

#Region " Changes Struct "

    ''' <summary>
    ''' Counts from one bulk merge. Total is set once in the constructor as the sum of the other
    ''' three and is not recomputed if a field is assigned later.
    ''' </summary>
    Public Structure Changes
        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer

        Public Sub New(ByVal intInserted As Integer, ByVal intUpdated As Integer, ByVal intDeleted As Integer)
            Total = intInserted + intUpdated + intDeleted
            Inserted = intInserted
            Updated = intUpdated
            Deleted = intDeleted
        End Sub

    End Structure

#End Region

#Region " Data Layer "

#Region " Internal Async Methods "
    ''' <summary>
    ''' Async form of LoadFromScalar. It returns Nothing when there is no row, in the same way.
    ''' </summary>
    Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync()
    End Function

    ''' <summary>
    ''' Async form of LoadFromCommand: first row only, and Nothing when there is none.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlCommand) As Task(Of DbPcsOperator)
        Dim objRecord As DbPcsOperator = Nothing
        Using datReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                If Await datReader.ReadAsync() Then objRecord = New DbPcsOperator(datReader)
            Finally
                datReader.Close()
            End Try
        End Using
        Return objRecord
    End Function

    ''' <summary>
    ''' Async form of LoadFromCommandList. Rows are read one await at a time into a new list, so an
    ''' empty result gives an empty list.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlCommand) As Task(Of List(Of DbPcsOperator))
        Dim lstRecords As New List(Of DbPcsOperator)
        Using datReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                Do While Await datReader.ReadAsync()
                    lstRecords.Add(New DbPcsOperator(datReader))
                Loop
            Finally
                datReader.Close()
            End Try
        End Using
        Return lstRecords
    End Function
#End Region

#Region " Exposed Async Methods "

    ''' <summary>
    ''' Awaits the same COUNT(*) command that GetCount runs. The Using ends after the await, so the
    ''' command stays alive until the query completes.
    ''' </summary>
    Public Shared Async Function GetCountAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Using scCommand As SqlCommand = DbPcsOperator.CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CType(Await DbPcsOperator.LoadFromScalarAsync(scCommand), Integer)
        End Using
    End Function

    ''' <summary>
    ''' Same unfiltered, unsorted select as LoadAll, read asynchronously.
    ''' </summary>
    Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsOperator))
        Using scCommand As SqlCommand = DbPcsOperator.CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await DbPcsOperator.LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Same keyed lookup as LoadByID: Nothing when the code is absent, the first row otherwise.
    ''' </summary>
    Public Shared Async Function LoadByIDAsync(
        ByVal shtfldOperatorCode As Short,
        ByVal scConnection As SqlConnection,
        Optional ByVal stTransaction As SqlTransaction = Nothing
    ) As Task(Of DbPcsOperator)
        Using scCommand As SqlCommand = DbPcsOperator.CreateSelect(New String() {
                "[fldOperatorCode] = @fldOperatorCode"},
                New SqlParameter() {
                    CreateParam("@fldOperatorCode", SqlDbType.SmallInt, shtfldOperatorCode)},
                Nothing, scConnection, stTransaction)
            Return Await DbPcsOperator.LoadFromCommandAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Same flag logic as Save. The flags change only after the awaited statement completes, so a
    ''' failed await leaves them as they were.
    ''' </summary>
    Public Async Function SaveAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        If m_blnIsNew Then
            Using scCommand As SqlCommand = DbPcsOperator.CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            Using scCommand As SqlCommand = DbPcsOperator.CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Function

    ''' <summary>
    ''' Same as Delete: a never-saved record is skipped without a round trip, and the flags are not
    ''' changed.
    ''' </summary>
    Public Async Function DeleteAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        If m_blnIsNew Then
            Exit Function
        End If
        Using scCommand As SqlCommand = DbPcsOperator.CreateDelete(scConnection, stTransaction)
            SetParamsDelete(scCommand)
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Filters the records the same way as the synchronous Save: only new or dirty records are
    ''' merged, with delete off.
    ''' </summary>
    Public Shared Async Function SaveAsync(
        ByVal lstRecords As List(Of DbPcsOperator),
        ByVal scConnection As SqlConnection,
        Optional ByVal stTransaction As SqlTransaction = Nothing
    ) As Task(Of Changes)
        Dim lnkRecords As New LinkedList(Of DbPcsOperator)()
        For Each objRecord As DbPcsOperator In lstRecords
            If objRecord.m_blnIsNew OrElse objRecord.m_blnIsDirty Then
                lnkRecords.AddLast(objRecord)
            End If
        Next
        Return Await BulkMergeAsync(lnkRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Same as Sync: every record is uploaded, and table rows whose code is not in the list are
    ''' deleted.
    ''' </summary>
    Public Shared Async Function SyncAsync(
        ByVal lstRecords As List(Of DbPcsOperator),
        ByVal scConnection As SqlConnection,
        Optional ByVal stTransaction As SqlTransaction = Nothing
    ) As Task(Of Changes)
        Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Same as the synchronous list Delete: returns the server's count of deleted rows.
    ''' </summary>
    Public Shared Async Function DeleteAsync(
        ByVal lstRecords As List(Of DbPcsOperator),
        ByVal scConnection As SqlConnection,
        Optional ByVal stTransaction As SqlTransaction = Nothing
    ) As Task(Of Integer)
        Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Mirrors BulkMerge step by step, with the create, upload and merge awaited. The drop in
    ''' Finally calls the synchronous DropSourceTempTable, under the same rule on when it runs.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(
        ByVal atRecords As DbPcsOperator(),
        ByVal blnInsert As Boolean,
        ByVal blnUpdate As Boolean,
        ByVal blnDelete As Boolean,
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction
    ) As Task(Of Changes)
        Dim objChanges As Changes
        Dim objError As Exception = Nothing
        Await DbPcsOperator.CreateMergeSourceTempTableAsync(scConnection, stTransaction)

        Try
            Await DbPcsOperator.UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            Using scMerge As SqlCommand = DbPcsOperator.CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                objChanges = Await DbPcsOperator.ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using

        Catch ex As Exception
            objError = ex
        Finally
            If objError Is Nothing OrElse stTransaction Is Nothing Then DbPcsOperator.DropSourceTempTable(scConnection, stTransaction)
        End Try

        If objError IsNot Nothing Then Throw objError

        For Each objRecord As DbPcsOperator In atRecords
            objRecord.m_blnIsNew = False
            objRecord.m_blnIsDirty = False
        Next

        Return objChanges
    End Function

    ''' <summary>
    ''' Mirrors BulkDelete, with the create, bulk copy and DELETE awaited. The drop in Finally runs
    ''' synchronously, and only when there was no error or no transaction.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(
        ByVal atRecords As DbPcsOperator(),
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction
    ) As Task(Of Integer)
        Dim intAffectedRows As Integer
        Dim objRow As DataRow
        Dim objError As Exception = Nothing
        Await DbPcsOperator.CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

        Try
            Using datUpload As DataTable = DbPcsOperator.CreateBulkDeleteTable()
                For Each objRecord As DbPcsOperator In atRecords
                    objRow = datUpload.NewRow()
                    objRecord.SetRowDelete(objRow)
                    datUpload.Rows.Add(objRow)
                Next

                Using oCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    oCopy.DestinationTableName = "#Source"

                    For Each objColumn As DataColumn In datUpload.Columns
                        oCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(objColumn.ColumnName, objColumn.ColumnName))
                    Next

                    Await oCopy.WriteToServerAsync(datUpload)
                End Using
            End Using

            Using scMerge As SqlCommand = DbPcsOperator.CreateBulkDelete(
                scConnection,
                stTransaction
            )
                intAffectedRows = Await scMerge.ExecuteNonQueryAsync()
            End Using

        Catch ex As Exception
            objError = ex
        Finally
            If objError Is Nothing OrElse stTransaction Is Nothing Then DbPcsOperator.DropSourceTempTable(scConnection, stTransaction)
        End Try

        If objError IsNot Nothing Then Throw objError

        Return intAffectedRows
    End Function

    ''' <summary>
    ''' Same counting as ProcessMerge, with the execute and each read awaited.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(
        ByVal atRecords As DbPcsOperator(),
        ByVal scMerge As SqlCommand,
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction
    ) As Task(Of Changes)
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer
        Using datReader As SqlDataReader = Await scMerge.ExecuteReaderAsync()
            Try
                Do While Await datReader.ReadAsync()
                    Select Case CType(datReader(0), String).ToLowerInvariant()
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                Loop
            Finally
                datReader.Close()
            End Try
        End Using
        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Async form of UploadMergeRecordsToTemp. The DataTable is filled in memory, then
    ''' WriteToServerAsync is awaited before the Using blocks dispose the copy and the table.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(
        ByVal atRecords As DbPcsOperator(),
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction
    ) As Task
        Dim objRow As DataRow
        Using tblSource As DataTable = DbPcsOperator.CreateBulkMergeTable()
            For Each objRecord As DbPcsOperator In atRecords
                objRow = tblSource.NewRow()
                objRecord.SetRowMerge(objRow)
                tblSource.Rows.Add(objRow)
            Next

            Using oCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                oCopy.DestinationTableName = "#Source"

                For Each objColumn As DataColumn In tblSource.Columns
                    oCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(objColumn.ColumnName, objColumn.ColumnName))
                Next

                Await oCopy.WriteToServerAsync(tblSource)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Same DDL as CreateMergeSourceTempTable. Both strings must stay identical so that both paths
    ''' upload into the same shape.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction
    ) As Task
        Dim strSQL As String = "CREATE TABLE [#Source] ([fldOperatorCode] SMALLINT, [fldOperatorName] VARCHAR(MAX), [fldOperatorPassword] VARCHAR(MAX), [fldOperatorMaster] BIT, [fldOperatorActive] BIT, [fldOperatorDomainUser] VARCHAR(MAX), [fldOperatorMSAGraderCode] VARCHAR(MAX), [fldOperatorDomainIdentifier] VARCHAR(MAX), [fldOperatorTimeoutMinutes] INT, [OperatorPreviledge] UNIQUEIDENTIFIER, [OperatorBarcode] VARCHAR(MAX), [OperatorTimeout] TIME(7), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        Using scCreate As New SqlCommand(strSQL, scConnection, stTransaction)
            scCreate.CommandTimeout = DbPcsOperator.SQLTIMEOUT
            Await scCreate.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Same key-only DDL as CreateDeleteSourceTempTable, executed asynchronously.
    ''' </summary>
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction
    ) As Task
        Dim strSQL As String = "CREATE TABLE [#Source] ([fldOperatorCode] SMALLINT)"
        Using scCreate As New SqlCommand(strSQL, scConnection, stTransaction)
            scCreate.CommandTimeout = DbPcsOperator.SQLTIMEOUT
            Await scCreate.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Same DROP as DropSourceTempTable, executed asynchronously.
    ''' </summary>
    Protected Shared Async Function DropSourceTempTableAsync(
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction
    ) As Task
        Dim strSQL As String = "DROP TABLE [#Source]"
        Using scDrop As New SqlCommand(strSQL, scConnection, stTransaction)
            scDrop.CommandTimeout = DbPcsOperator.SQLTIMEOUT
            Await scDrop.ExecuteNonQueryAsync()
        End Using
    End Function

#End Region

#End Region

End Class
