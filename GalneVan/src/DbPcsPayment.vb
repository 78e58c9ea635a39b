' Maps rows of the Payments table to objects and moves them between SQL Server and memory, one at
' a time or in bulk. Single records track whether they are new or dirty, and Save and Delete pick
' an INSERT, UPDATE or DELETE from those two flags. Bulk calls follow a fixed order: create the
' #Source temp table, bulk-copy the records into it, run one MERGE or DELETE join against
' Payments, then drop #Source. The MERGE output is read back to copy new IDs onto the records and
' count the actions. Each async member mirrors its sync twin step for step.
Imports System.Data.SqlClient
Imports System.ComponentModel

Public Class DbPcsPayment
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' SqlCommand.CommandTimeout is measured in seconds, so this value allows 30 seconds.
    ''' Commands built in GetPaymentsDictionary and GetPaymentID do not use
    ''' it.
    ''' </summary>
    Public Const SQLTIMEOUT as Integer = 30

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    #Region "Fields"

    ''' <summary>
    ''' Column name shared by the merge DataTable, the #Source CREATE TABLE text and the MERGE
    ''' update condition. All three must stay spelled the same, because the bulk copy maps columns
    ''' by name.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    ''' <summary>
    ''' Starts at 0 on a new object and is replaced by the server-assigned ID after an insert. A 0
    ''' here is what lets the bulk MERGE treat the record as unmatched.
    ''' </summary>
    Private m_lngfldPaymentID As Long
    Private m_strfldPaymentDescription As String
    Private m_blnfldPaymentActive As Boolean
    Private m_strfldPaymentProcess As String
    Private m_blnfldPaymentIncludeInTakings As Boolean
    Private m_strPaymentConfirmationQuestion As String
    Private m_strPaymentConfirmationPositiveText As String
    Private m_strPaymentConfirmationNegativeText As String


    ''' <summary>
    ''' Set only by the public constructor. Objects built from a reader start with it False, so Save
    ''' updates them rather than inserting them.
    ''' </summary>
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by every setter except fldPaymentID's. Cleared after a successful save or bulk merge,
    ''' and copied into __MODIFIED__ so the MERGE only updates rows flagged 1.
    ''' </summary>
    Private m_blnIsDirty As Boolean
''' <summary>
''' Bracketed column names, in the same order as the SELECT list in CreateSelect and the fixed
''' reader ordinals 0 to 7.
''' </summary>
public shared ReadOnly EscapedSelectFields() As String =New string(){"[fldPaymentID]", _
 "[fldPaymentDescription]", _
 "[fldPaymentActive]", _
 "[fldPaymentProcess]", _
 "[fldPaymentIncludeInTakings]", _
 "[PaymentConfirmationQuestion]", _
 "[PaymentConfirmationPositiveText]", _
 "[PaymentConfirmationNegativeText]"}
    #End Region






    #Region "Properties"

    Public Property fldPaymentID As Long
        Get
            Return m_lngfldPaymentID
        End Get

        Set(lngValue As Long)
            ' Object.Equals compares the boxed values, so setting the same ID again raises no
            ' event. This setter does not mark the record dirty, so Save and ProcessMerge can
            ' write the server ID through it without causing a later UPDATE.
            If Object.Equals(m_lngfldPaymentID, lngValue) Then
                Return
            End If

            m_lngfldPaymentID = lngValue
            RaisePropertyChanged("fldPaymentID")
        End Set
    End Property

    Public Property fldPaymentDescription As String
        Get
            Return m_strfldPaymentDescription
        End Get

        Set(strValue As String)
            If Object.Equals(m_strfldPaymentDescription, strValue) Then
                Return
            End If

            m_strfldPaymentDescription = strValue
            ' Any real change makes the next Save issue an UPDATE. In a bulk merge it also sends
            ' __MODIFIED__ = 1.
            m_blnIsDirty = True
            RaisePropertyChanged("fldPaymentDescription")
        End Set
    End Property

    Public Property fldPaymentActive As Boolean
        Get
            Return m_blnfldPaymentActive
        End Get

        Set(blnValue As Boolean)
            If Object.Equals(m_blnfldPaymentActive, blnValue) Then
                Return
            End If

            m_blnfldPaymentActive = blnValue
            m_blnIsDirty = True
            RaisePropertyChanged("fldPaymentActive")
        End Set
    End Property

    Public Property fldPaymentProcess As String
        Get
            Return m_strfldPaymentProcess
        End Get

        Set(strValue As String)
            If Object.Equals(m_strfldPaymentProcess, strValue) Then
                Return
            End If

            m_strfldPaymentProcess = strValue
            m_blnIsDirty = True
            RaisePropertyChanged("fldPaymentProcess")
        End Set
    End Property

    Public Property fldPaymentIncludeInTakings As Boolean
        Get
            Return m_blnfldPaymentIncludeInTakings
        End Get

        Set(blnValue As Boolean)
            If Object.Equals(m_blnfldPaymentIncludeInTakings, blnValue) Then
                Return
            End If

            m_blnfldPaymentIncludeInTakings = blnValue
            m_blnIsDirty = True
            RaisePropertyChanged("fldPaymentIncludeInTakings")
        End Set
    End Property

    Public Property PaymentConfirmationQuestion As String
        Get
            Return m_strPaymentConfirmationQuestion
        End Get

        Set(strValue As String)
            If Object.Equals(m_strPaymentConfirmationQuestion, strValue) Then
                Return
            End If

            m_strPaymentConfirmationQuestion = strValue
            m_blnIsDirty = True
            RaisePropertyChanged("PaymentConfirmationQuestion")
        End Set
    End Property

    Public Property PaymentConfirmationPositiveText As String
        Get
            Return m_strPaymentConfirmationPositiveText
        End Get

        Set(strValue As String)
            If Object.Equals(m_strPaymentConfirmationPositiveText, strValue) Then
                Return
            End If

            m_strPaymentConfirmationPositiveText = strValue
            m_blnIsDirty = True
            RaisePropertyChanged("PaymentConfirmationPositiveText")
        End Set
    End Property

    Public Property PaymentConfirmationNegativeText As String
        Get
            Return m_strPaymentConfirmationNegativeText
        End Get

        Set(strValue As String)
            If Object.Equals(m_strPaymentConfirmationNegativeText, strValue) Then
                Return
            End If

            m_strPaymentConfirmationNegativeText = strValue
            m_blnIsDirty = True
            RaisePropertyChanged("PaymentConfirmationNegativeText")
        End Set
    End Property

    #End Region

    
    #Region "Constructors"

    ''' <summary>
    ''' Only this constructor marks the object new. Its ID stays 0 until Save or a bulk merge
    ''' returns the inserted row's ID.
    ''' </summary>
    Public Sub New()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads by fixed position, so the reader's columns must come in CreateSelect's order: ID,
    ''' description, active, process, include-in-takings, then the three confirmation texts.
    ''' </summary>
    Protected Sub New(drReader As SqlDataReader)
        ' Columns 0, 1, 2 and 4 are assigned without a DBNull check, so they must hold values. The
        ' others turn NULL into Nothing.
        m_lngfldPaymentID = drReader(0)
        m_strfldPaymentDescription = drReader(1)
        m_blnfldPaymentActive = drReader(2)
        m_strfldPaymentProcess = If(drReader.IsDBNull(3), Nothing, drReader(3))
        m_blnfldPaymentIncludeInTakings = drReader(4)
        m_strPaymentConfirmationQuestion = If(drReader.IsDBNull(5), Nothing, drReader(5))
        m_strPaymentConfirmationPositiveText = If(drReader.IsDBNull(6), Nothing, drReader(6))
        m_strPaymentConfirmationNegativeText = If(drReader.IsDBNull(7), Nothing, drReader(7))

    End Sub

    #End Region

    
    #Region "Ordinals"

    ''' <summary>
    ''' Column positions looked up by name, for readers whose column order or set differs from
    ''' CreateSelect. A missing column gets -1.
    ''' </summary>
    Public NotInheritable Class Ordinals
        Public FieldfldPaymentID As Integer
        Public FieldfldPaymentDescription As Integer
        Public FieldfldPaymentActive As Integer
        Public FieldfldPaymentProcess As Integer
        Public FieldfldPaymentIncludeInTakings As Integer
        Public FieldPaymentConfirmationQuestion As Integer
        Public FieldPaymentConfirmationPositiveText As Integer
        Public FieldPaymentConfirmationNegativeText As Integer

        ''' <summary>
        ''' Names are lower-cased on both sides, so the match ignores case. For example, with prefix
        ''' "p_" the ID field looks for "p_fldpaymentid", and a column named "P_FldPaymentID" at
        ''' position 3 gives FieldfldPaymentID = 3.
        ''' </summary>
        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim astrFields As New List(Of String)

            ' Builds the list in reader order, so a name's List index equals its reader ordinal.
            ' If two columns share a name, IndexOf returns the first one.
            For iField As Integer =0 To drReader.FieldCount - 1
                astrFields.Add(drReader.GetName(iField).ToLower())
            Next iField

            Me.FieldfldPaymentID = astrFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldPaymentID").ToLower())
            Me.FieldfldPaymentDescription = astrFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldPaymentDescription").ToLower())
            Me.FieldfldPaymentActive = astrFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldPaymentActive").ToLower())
            Me.FieldfldPaymentProcess = astrFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldPaymentProcess").ToLower())
            Me.FieldfldPaymentIncludeInTakings = astrFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldPaymentIncludeInTakings").ToLower())
            Me.FieldPaymentConfirmationQuestion = astrFields.IndexOf((If(strFieldPrefix, String.Empty) & "PaymentConfirmationQuestion").ToLower())
            Me.FieldPaymentConfirmationPositiveText = astrFields.IndexOf((If(strFieldPrefix, String.Empty) & "PaymentConfirmationPositiveText").ToLower())
            Me.FieldPaymentConfirmationNegativeText = astrFields.IndexOf((If(strFieldPrefix, String.Empty) & "PaymentConfirmationNegativeText").ToLower())
        End Sub

    End Class

    ''' <summary>
    ''' Skips any field whose ordinal is -1 and leaves it at its default, so a partial column set
    ''' gives a partly filled object. The object is not marked new.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldfldPaymentID > -1 Then
            m_lngfldPaymentID = drReader(oOrdinals.FieldfldPaymentID)
        End If
        If oOrdinals.FieldfldPaymentDescription > -1 Then
            m_strfldPaymentDescription = drReader(oOrdinals.FieldfldPaymentDescription)
        End If
        If oOrdinals.FieldfldPaymentActive > -1 Then
            m_blnfldPaymentActive = drReader(oOrdinals.FieldfldPaymentActive)
        End If
        If oOrdinals.FieldfldPaymentProcess > -1 Then
            m_strfldPaymentProcess = If(drReader.IsDBNull(oOrdinals.FieldfldPaymentProcess), Nothing, drReader(oOrdinals.FieldfldPaymentProcess))
        End If
        If oOrdinals.FieldfldPaymentIncludeInTakings > -1 Then
            m_blnfldPaymentIncludeInTakings = drReader(oOrdinals.FieldfldPaymentIncludeInTakings)
        End If
        If oOrdinals.FieldPaymentConfirmationQuestion > -1 Then
            m_strPaymentConfirmationQuestion = If(drReader.IsDBNull(oOrdinals.FieldPaymentConfirmationQuestion), Nothing, drReader(oOrdinals.FieldPaymentConfirmationQuestion))
        End If
        If oOrdinals.FieldPaymentConfirmationPositiveText > -1 Then
            m_strPaymentConfirmationPositiveText = If(drReader.IsDBNull(oOrdinals.FieldPaymentConfirmationPositiveText), Nothing, drReader(oOrdinals.FieldPaymentConfirmationPositiveText))
        End If
        If oOrdinals.FieldPaymentConfirmationNegativeText > -1 Then
            m_strPaymentConfirmationNegativeText = If(drReader.IsDBNull(oOrdinals.FieldPaymentConfirmationNegativeText), Nothing, drReader(oOrdinals.FieldPaymentConfirmationNegativeText))
        End If
    End Sub

    #End Region

    
    #Region "Change counters"

    ''' <summary>
    ''' Per-action counts from a bulk merge. Total is fixed when the structure is built and is not
    ''' recomputed if a field changes later.
    ''' </summary>
    Public Structure Changes
        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer

        ''' <summary>
        ''' Total is the plain sum. For example, 2 inserted, 3 updated and 0 deleted give Total 5.
        ''' </summary>
        Public Sub New(intInserted As Integer, intUpdated As Integer, intDeleted As Integer)
            Me.Total = intInserted + intUpdated + intDeleted
            Me.Inserted = intInserted
            Me.Updated = intUpdated
            Me.Deleted = intDeleted
        End Sub
    End Structure

    #End Region

    #Region "Event raisers"

    ''' <summary>
    ''' Used by every setter with the property's own name, so bound listeners refresh just that
    ''' property.
    ''' </summary>
    Protected Sub RaisePropertyChanged(strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

    #End Region

    #Region "Set parameters"

    ''' <summary>
    ''' Positions 0 to 6 must follow the Add order in CreateInsert. The ID is not sent, because the
    ''' server generates it.
    ''' </summary>
    Protected Sub SetParamsInsert(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_strfldPaymentDescription
        scCommand.Parameters(1).Value = m_blnfldPaymentActive
        ' Nullable strings become DBNull. The description is passed as it is, without this
        ' conversion.
        scCommand.Parameters(2).Value = If(m_strfldPaymentProcess, DBNull.Value)
        scCommand.Parameters(3).Value = m_blnfldPaymentIncludeInTakings
        scCommand.Parameters(4).Value = If(m_strPaymentConfirmationQuestion, DBNull.Value)
        scCommand.Parameters(5).Value = If(m_strPaymentConfirmationPositiveText, DBNull.Value)
        scCommand.Parameters(6).Value = If(m_strPaymentConfirmationNegativeText, DBNull.Value)

    End Sub

    ''' <summary>
    ''' Same layout as CreateUpdate. Position 0 is the ID used in its WHERE clause, followed by the
    ''' seven data columns.
    ''' </summary>
    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_lngfldPaymentID
        scCommand.Parameters(1).Value = m_strfldPaymentDescription
        scCommand.Parameters(2).Value = m_blnfldPaymentActive
        scCommand.Parameters(3).Value = If(m_strfldPaymentProcess, DBNull.Value)
        scCommand.Parameters(4).Value = m_blnfldPaymentIncludeInTakings
        scCommand.Parameters(5).Value = If(m_strPaymentConfirmationQuestion, DBNull.Value)
        scCommand.Parameters(6).Value = If(m_strPaymentConfirmationPositiveText, DBNull.Value)
        scCommand.Parameters(7).Value = If(m_strPaymentConfirmationNegativeText, DBNull.Value)

    End Sub

    ''' <summary>
    ''' Fills the only parameter of CreateDelete, so the row removed is the one whose ID equals this
    ''' object's current ID.
    ''' </summary>
    Protected Sub SetParamsDelete(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_lngfldPaymentID
    End Sub

    ''' <summary>
    ''' Positions 0 to 8 follow CreateBulkMergeTable's column order. Position 8 carries the dirty
    ''' flag that becomes __MODIFIED__ in #Source.
    ''' </summary>
    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = m_lngfldPaymentID
        drRow(1) = m_strfldPaymentDescription
        drRow(2) = m_blnfldPaymentActive
        drRow(3) = If(m_strfldPaymentProcess, DBNull.Value)
        drRow(4) = m_blnfldPaymentIncludeInTakings
        drRow(5) = If(m_strPaymentConfirmationQuestion, DBNull.Value)
        drRow(6) = If(m_strPaymentConfirmationPositiveText, DBNull.Value)
        drRow(7) = If(m_strPaymentConfirmationNegativeText, DBNull.Value)
        drRow(8) = m_blnIsDirty
    End Sub

    ''' <summary>
    ''' Fills the single ID column of the bulk-delete DataTable.
    ''' </summary>
    Protected Sub SetRowDelete(drRow As DataRow)
        drRow(0) = m_lngfldPaymentID
    End Sub

    #End Region

    
    #Region "Loaders"

    ''' <summary>
    ''' Runs SELECT COUNT(*) over the whole table with no filter. The Object returned by
    ''' ExecuteScalar is converted to Integer on return.
    ''' </summary>
    Public Shared Function GetCount(scConnection As SQLConnection, Optional stTransaction As SqlTransaction = Nothing) As Integer
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromScalar(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' An empty table gives an empty list, not Nothing. The rows come back in no set order, since
    ''' no sort is passed.
    ''' </summary>
    Public Shared Function LoadAll (scConnection As SQLConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPayment)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function
    
    ''' <summary>
    ''' Returns Nothing when no row has this ID. When several rows match, only the first one read is
    ''' used.
    ''' </summary>
    Public Shared Function LoadByID(lngfldPaymentID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsPayment
        Using scCommand As SqlCommand = CreateSelect((new string(){"[fldPaymentID] = @fldPaymentID"}),(new SqlParameter(){CreateParam("@fldPaymentID", SqlDbType.BigInt, lngfldPaymentID)}), Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scCommand)
        End Using
    End Function
    

    #End Region

    #Region "Savers"

    ''' <summary>
    ''' Chooses the action from the flags: new means INSERT, dirty means UPDATE, and neither means
    ''' no database call. If the command throws, the flags stay as they were, so the call can be
    ''' repeated.
    ''' </summary>
    Public Sub Save(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
        If m_blnIsNew Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)

                ' The INSERT writes the new ID into @Output and then selects it. SQL Server
                ' rejects a bare OUTPUT clause on a table with enabled triggers, which this form
                ' avoids.
                Using drReader As SqlDataReader = scCommand.ExecuteReader()
                    Try
                        If drReader.Read() Then
                            ' The ID is set through the property, so listeners are told of it. If
                            ' no row comes back the ID stays 0, but the flags below are still
                            ' cleared.
                            fldPaymentID = drReader(0)
                        End If
                    Finally
                        drReader.Close()
                    End Try
                End Using

                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            ' The UPDATE's affected row count is not checked. If no row has this ID, nothing
            ' changes in the table and the object is still marked clean.
            Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCommand)
                scCommand.ExecuteNonQuery()

                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Sub

    #End Region


    #Region "Deleter"

    ''' <summary>
    ''' A new object has no row yet, so nothing is sent. After a delete the flags are left as they
    ''' were.
    ''' </summary>
    Public Sub Delete(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
        If m_blnIsNew Then
            Return
        End If

        Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
            SetParamsDelete(scCommand)
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    #End Region

    
    #Region "Bulk savers"

    ''' <summary>
    ''' Sends only new or dirty records. The merge runs with delete turned off, so rows missing from
    ''' the list are left alone. All records sent are marked clean afterwards.
    ''' </summary>
    Public Shared Function Save(lstRecords As List(Of DbPcsPayment), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Dim llstRecords As New LinkedList(Of DbPcsPayment)

        For Each oDbPcsPayment As DbPcsPayment In lstRecords
            If oDbPcsPayment.m_blnIsNew OrElse oDbPcsPayment.m_blnIsDirty Then
                llstRecords.AddLast(oDbPcsPayment)
            End If
        Next oDbPcsPayment

        ' The array index of each record becomes its __RecordIndex__ in #Source. That is how
        ' ProcessMerge finds which object receives which new ID.
        Return BulkMerge(llstRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Sends every record with delete turned on. Payments rows that match no record in the list are
    ''' deleted, so the table ends up holding exactly the list's rows. Unchanged records match but
    ''' are not updated, because their __MODIFIED__ is 0.
    ''' </summary>
    Public Shared Function Sync(lstRecords As List(Of DbPcsPayment), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Deletes every table row whose ID equals the ID of a record in the list. Returns the server's
    ''' affected row count, not the list length.
    ''' </summary>
    Public Shared Function Delete(lstRecords As List(Of DbPcsPayment), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Integer
        Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Order matters: #Source must exist before the upload, and the upload must finish before the
    ''' MERGE reads it. The failure is caught, cleanup runs, and then the failure is thrown again,
    ''' so the flags below are reset only when everything succeeded.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsPayment(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
        Dim oChanges As Changes
        Dim oException As Exception = Nothing

        ' Runs outside the Try. If CREATE TABLE fails, for example because #Source is still on
        ' this connection, no drop is attempted.
        CreateMergeSourceTempTable(scConnection, stTransaction)

        Try
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                oChanges = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch oEx As Exception
            oException = oEx
        Finally
            ' After a failure inside the caller's transaction the drop is skipped. #Source then
            ' stays on the connection unless that transaction's rollback undoes its creation, and
            ' the next bulk call on the connection would hit the existing table.
            If oException Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If oException IsNot Nothing Then
            Throw oException
        End If

        ' Runs only on success. Records that the merge matched but did not update are also marked
        ' clean.
        For Each oDbPcsPayment As DbPcsPayment In atRecords
            oDbPcsPayment.m_blnIsNew = False
            oDbPcsPayment.m_blnIsDirty = False
        Next oDbPcsPayment

        Return oChanges
    End Function

    ''' <summary>
    ''' Same create, copy, act, drop order as BulkMerge, but #Source holds only IDs, and one DELETE
    ''' join removes the matching rows.
    ''' </summary>
    Protected Shared Function BulkDelete(atRecords As DbPcsPayment(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Integer
        Dim intDeleted As Integer
        Dim oException As Exception = Nothing

        ' Creates a one-column #Source. It has no index or flag column, because the delete needs
        ' only the IDs.
        CreateDeleteSourceTempTable(scConnection, stTransaction)

        Try
            Using dt As DataTable = CreateBulkDeleteTable()
                Dim drRow As DataRow

                For Each oDbPcsPayment As DbPcsPayment In atRecords
                    drRow = dt.NewRow()
                    oDbPcsPayment.SetRowDelete(drRow)
                    dt.Rows.Add(drRow)
                Next oDbPcsPayment

                ' Passes the caller's transaction, so the bulk copy sees the temp table and takes
                ' part in the same transaction.
                Using bc As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    bc.DestinationTableName = "#Source"

                    ' Maps every column by name, so the copy does not depend on the order of
                    ' columns in #Source.
                    For Each oColumn As DataColumn In dt.Columns
                        bc.ColumnMappings.Add( New SqlBulkCopyColumnMapping( oColumn.ColumnName, oColumn.ColumnName ) )
                    Next oColumn

                    bc.WriteToServer(dt)
                End Using
            End Using

            ' The count is the number of Payments rows the join deleted. IDs that do not exist add
            ' nothing, and duplicate IDs in the list still delete each row only once.
            Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                intDeleted = scDelete.ExecuteNonQuery()
            End Using
        Catch oEx As Exception
            oException = oEx
        Finally
            ' Same rule as in BulkMerge: when a failure happens inside a caller's transaction, the
            ' drop is skipped.
            If oException Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If oException IsNot Nothing Then
            Throw oException
        End If

        Return intDeleted
    End Function
    
    ''' <summary>
    ''' Reads one output row per merge action: column 0 is the inserted or updated ID, column 1 is
    ''' $action, and column 2 is the source __RecordIndex__. Matched rows whose flag is 0 produce no
    ''' output row, so they are not counted.
    ''' </summary>
    Protected Shared Function ProcessMerge(atRecords As DbPcsPayment(), scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        Using drChanges As SqlDataReader = scMerge.ExecuteReader()
            Try
                Dim intIndex As Integer

                While drChanges.Read()
                    ' Deleted rows have no source row, so their record index is NULL and no object
                    ' is touched. Inserted and updated rows always carry an index.
                    If Not drChanges.IsDBNull(2) Then
                        intIndex = drChanges(2)
                        ' Relies on #Source's IDENTITY(0,1) numbering rows in upload order. For
                        ' example, with three records uploaded, an output row with index 1 writes
                        ' its server ID into atRecords(1).
                        atRecords(intIndex).fldPaymentID = drChanges(0)
                    End If

                    ' $action comes back as upper-case INSERT, UPDATE or DELETE. Lower-casing
                    ' makes the cases match, and any other text is ignored.
                    Select Case CStr(drChanges(1)).ToLowerInvariant()
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                End While
            Finally
                drChanges.Close()
            End Try
        End Using

        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Builds one DataTable row per record and then bulk-copies them all into #Source in one call.
    ''' An empty array copies no rows.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsPayment(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using dt As DataTable = CreateBulkMergeTable()
           Dim drRow As DataRow

            For Each oDbPcsPayment As DbPcsPayment In atRecords
                drRow = dt.NewRow()
                oDbPcsPayment.SetRowMerge(drRow)
                dt.Rows.Add(drRow)
            Next oDbPcsPayment

            Using bc As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                bc.DestinationTableName = "#Source"

                ' Mapping by name is needed here. #Source has __RecordIndex__ in the ninth place
                ' and __MODIFIED__ after it, while the DataTable has __MODIFIED__ ninth and no
                ' index column, so a copy by position would misalign them.
                For Each oColumn As DataColumn In dt.Columns
                    bc.ColumnMappings.Add( New SqlBulkCopyColumnMapping( oColumn.ColumnName, oColumn.ColumnName ) )
                Next oColumn

                bc.WriteToServer(dt)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Must run on the same open connection as the upload and the MERGE, because #Source is a
    ''' session-local temp table.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        ' __RecordIndex__ is server-generated starting at 0, which gives each uploaded row its
        ' position in the records array. __MODIFIED__ is NOT NULL, so every uploaded row must
        ' carry the flag.
        Const strSQL As String = "CREATE TABLE [#Source] ([fldPaymentID] BIGINT, [fldPaymentDescription] VARCHAR(MAX), [fldPaymentActive] BIT, [fldPaymentProcess] VARCHAR(MAX), [fldPaymentIncludeInTakings] BIT, [PaymentConfirmationQuestion] NVARCHAR(MAX), [PaymentConfirmationPositiveText] NVARCHAR(MAX), [PaymentConfirmationNegativeText] NVARCHAR(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = DbPcsPayment.SQLTIMEOUT

            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Uses the same #Source name as the merge table, so only one of the two can exist on a
    ''' connection at a time.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Const strSQL As String = "CREATE TABLE [#Source] ([fldPaymentID] BIGINT)"

        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = DbPcsPayment.SQLTIMEOUT

            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Fails if #Source does not exist, so it should only run after a successful create.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Const strSQL As String = "DROP TABLE [#Source]"

        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = DbPcsPayment.SQLTIMEOUT

            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Column names match #Source and the table's columns, and the column order matches
    ''' SetRowMerge's positions 0 to 8.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim dt As New DataTable("Payments")
        dt.Columns.Add( "fldPaymentID", GetType(Long) )
        dt.Columns.Add( "fldPaymentDescription", GetType(String) )
        dt.Columns.Add( "fldPaymentActive", GetType(Boolean) )
        dt.Columns.Add( "fldPaymentProcess", GetType(String) )
        dt.Columns.Add( "fldPaymentIncludeInTakings", GetType(Boolean) )
        dt.Columns.Add( "PaymentConfirmationQuestion", GetType(String) )
        dt.Columns.Add( "PaymentConfirmationPositiveText", GetType(String) )
        dt.Columns.Add( "PaymentConfirmationNegativeText", GetType(String) )
        ' The last column carries each record's dirty flag into #Source's __MODIFIED__.
        dt.Columns.Add( BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean) )

        Return dt
    End Function

    ''' <summary>
    ''' A single ID column, filled by SetRowDelete and copied to the one-column #Source.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dt As New DataTable("Payments")
        dt.Columns.Add( "fldPaymentID", GetType(Long) )

        Return dt
    End Function

    #End Region


    #Region "Data access helper functions"

    ''' <summary>
    ''' Returns whatever ExecuteScalar gives: the first column of the first row, or Nothing when
    ''' there are no rows.
    ''' </summary>
    Protected Shared Function LoadFromScalar(scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar()
    End Function

    ''' <summary>
    ''' Reads at most one row. Extra rows are discarded when the reader closes, and no row gives
    ''' Nothing.
    ''' </summary>
    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsPayment
        Dim oDbPcsPayment As DbPcsPayment = Nothing

        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                ' New(drReader) reads by fixed position, so the command must select CreateSelect's
                ' column list in its order.
                If drReader.Read() Then
                    oDbPcsPayment = New DbPcsPayment(drReader)
                End If
            Finally
                 drReader.Close()
            End Try
        End Using

        Return oDbPcsPayment
    End Function

    ''' <summary>
    ''' Builds one object per row, in reader order, using the positional constructor.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsPayment)
        Dim oDbPcsPayments As New List(Of DbPcsPayment)

        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    oDbPcsPayments.Add(New DbPcsPayment(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using

        Return oDbPcsPayments
    End Function

    ''' <summary>
    ''' Sets both the name and the SQL type, so the server receives BigInt or VarChar rather than a
    ''' type guessed from the value.
    ''' </summary>
    Protected Shared Function CreateParam(strName As String, sdtType As SqlDbType, objValue As Object) As SqlParameter
        Return New SqlParameter(strName, sdtType) With {
            .Value=objValue
        }
    End Function

    
    ''' <summary>
    ''' Same WHERE building as CreateSelect, but with a COUNT(*) head. The shown callers pass no
    ''' filters.
    ''' </summary>
    Protected Shared Function CreateCount(astrWhere As String (), aspParams AS SqlParameter(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "SELECT COUNT(*)" & vbCrLf & "FROM [Payments]"

        If Not astrWhere Is Nothing AndAlso astrWhere.Length > 0 Then
            ' Each clause is wrapped in parentheses and joined with AND. For example, {"a = 1", "b
            ' = 2"} gives WHERE (a = 1) on one line and AND (b = 2) on the next. Clauses are put
            ' into the text as they are, so values should come in through parameters.
            strSQL &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If


        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = DbPcsPayment.SQLTIMEOUT


        If Not aspParams Is Nothing AndAlso aspParams.Length > 0 Then
            scCommand.Parameters.AddRange(aspParams)
        End If

        Return scCommand
    End Function

    ''' <summary>
    ''' Passes -1 as the limit, which means no TOP.
    ''' </summary>
    Protected Shared Function CreateSelect(astrWhere As String (), aspParams AS SqlParameter(), astrSort AS String(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    
    ''' <summary>
    ''' Builds SELECT with an optional TOP, the fixed column list, an optional WHERE and an optional
    ''' ORDER BY, then attaches any parameters.
    ''' </summary>
    Protected Shared Function CreateSelect(astrWhere As String (), aspParams AS SqlParameter(), astrSort AS String(), intLimit AS Integer, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String

        ' Any negative limit omits TOP. A limit of 0 gives TOP (0), which returns no rows.
        If intLimit < 0 Then
            strSQL = "SELECT "
        Else
            strSQL = "SELECT TOP (" & intLimit & ") "
        End If

        strSQL &= "[fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings], [PaymentConfirmationQuestion], [PaymentConfirmationPositiveText], [PaymentConfirmationNegativeText]" & vbCrLf & "FROM [Payments]"

        If Not astrWhere Is Nothing AndAlso astrWhere.Length > 0 Then
            strSQL &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If

        If Not astrSort Is Nothing AndAlso astrSort.Length > 0 Then
            ' Sort items are joined with commas as they are. For example,
            ' {"[fldPaymentDescription]", "[fldPaymentID] DESC"} becomes one ORDER BY list.
            strSQL &= vbCrLf & "ORDER BY " & String.Join(", ", astrSort)
        End If

        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = DbPcsPayment.SQLTIMEOUT

        If Not aspParams Is Nothing AndAlso aspParams.Length > 0 Then
            scCommand.Parameters.AddRange(aspParams)
        End If

        Return scCommand
    End Function

    ''' <summary>
    ''' The parameters have a type but no value. SetParamsInsert fills them by position, so the Add
    ''' order here fixes that method's indexes.
    ''' </summary>
    Protected Shared Function CreateInsert(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        ' INSERT leaves out fldPaymentID, so the server supplies it. The final SELECT returns that
        ' ID as the only result set, which Save reads at ordinal 0.
        Const strSQL As String = "DECLARE @Output TABLE([fldPaymentID] BIGINT);" & vbCrLf & "INSERT INTO [Payments] ([fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings], [PaymentConfirmationQuestion], [PaymentConfirmationPositiveText], [PaymentConfirmationNegativeText])" & vbCrLf & "OUTPUT INSERTED.[fldPaymentID] INTO @Output" & vbCrLf & "VALUES (@fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess, @fldPaymentIncludeInTakings, @PaymentConfirmationQuestion, @PaymentConfirmationPositiveText, @PaymentConfirmationNegativeText);" & vbCrLf & "SELECT * FROM @Output"

        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {
            .CommandTimeout=DbPcsPayment.SQLTIMEOUT
        }
        ' VarChar for the description and process columns and NVarChar for the confirmation texts,
        ' matching the column types used in #Source.
        scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldPaymentIncludeInTakings", SqlDbType.Bit)
        scCommand.Parameters.Add("@PaymentConfirmationQuestion", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@PaymentConfirmationPositiveText", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@PaymentConfirmationNegativeText", SqlDbType.NVarChar)

        Return scCommand
    End Function

    ''' <summary>
    ''' One-row UPDATE keyed on fldPaymentID. It rewrites all seven data columns whichever of them
    ''' changed.
    ''' </summary>
    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const strSQL As String = "UPDATE [Payments]" & vbCrLf & "SET [fldPaymentDescription] = @fldPaymentDescription, [fldPaymentActive] = @fldPaymentActive, [fldPaymentProcess] = @fldPaymentProcess, [fldPaymentIncludeInTakings] = @fldPaymentIncludeInTakings, [PaymentConfirmationQuestion] = @PaymentConfirmationQuestion, [PaymentConfirmationPositiveText] = @PaymentConfirmationPositiveText, [PaymentConfirmationNegativeText] = @PaymentConfirmationNegativeText" & vbCrLf & "WHERE ([fldPaymentID] = @fldPaymentID)"

        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {
            .CommandTimeout=DbPcsPayment.SQLTIMEOUT
        }
        ' Added first so it sits at index 0, where SetParamsUpdate puts the ID.
        scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldPaymentIncludeInTakings", SqlDbType.Bit)
        scCommand.Parameters.Add("@PaymentConfirmationQuestion", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@PaymentConfirmationPositiveText", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@PaymentConfirmationNegativeText", SqlDbType.NVarChar)

        Return scCommand
    End Function

    ''' <summary>
    ''' Deletes by ID only. SetParamsDelete supplies the value.
    ''' </summary>
    Protected Shared Function CreateDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const strSQL As String = "DELETE FROM [Payments]" & vbCrLf & "WHERE [fldPaymentID] = @fldPaymentID"

        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {
            .CommandTimeout=DbPcsPayment.SQLTIMEOUT
        }
        scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt)

        Return scCommand
    End Function

    ''' <summary>
    ''' Puts together a MERGE from #Source into Payments. The three flags turn the INSERT, DELETE
    ''' and UPDATE branches on or off. Every shown call passes Nothing for partition fields.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, astrPartitionFields As String (), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        ' IDs match when they are equal, or when both are NULL. A new record carries ID 0, so
        ' unless a table row has ID 0 it is not matched and falls to the insert branch.
        Dim strSQL As String = "DECLARE @Output TABLE([fldPaymentID] BIGINT, [__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf & "MERGE INTO [Payments] AS d" & vbCrLf & "USING [#Source] AS s" & vbCrLf & "ON (((d.[fldPaymentID] IS NOT NULL AND s.[fldPaymentID] IS NOT NULL AND d.[fldPaymentID] = s.[fldPaymentID]) OR (d.[fldPaymentID] IS NULL AND s.[fldPaymentID] IS NULL)))" & vbCrLf

        If Not astrPartitionFields Is Nothing AndAlso astrPartitionFields.Length > 0 Then
            ' When partition fields are given, each is added to the match condition as d.[field] =
            ' s.[field], with names escaped by EscapeSqlName.
            strSQL &= "AND (" & String.Join(") AND (", astrPartitionFields.Select( Function (strField) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField) ).ToArray()) & ")" & vbCrLf
        End If

        ' Inserts every column except the ID for source rows with no matching table row.
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf
            strSQL &= "    THEN INSERT ([fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings], [PaymentConfirmationQuestion], [PaymentConfirmationPositiveText], [PaymentConfirmationNegativeText])" & vbCrLf
            strSQL &= "    VALUES (s.[fldPaymentDescription], s.[fldPaymentActive], s.[fldPaymentProcess], s.[fldPaymentIncludeInTakings], s.[PaymentConfirmationQuestion], s.[PaymentConfirmationPositiveText], s.[PaymentConfirmationNegativeText])" & vbCrLf
        End If

        ' Without partition fields, every table row with no source row is deleted. With them, only
        ' rows where each field equals a parameter named @ plus the field are deleted, and this
        ' method does not add those parameters.
        If blnDelete Then
            If Not astrPartitionFields Is Nothing AndAlso astrPartitionFields.Length > 0 Then
                strSQL &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select( Function (strField) "d." & EscapeSqlName(strField) & " = @" & strField ).ToArray()) & ")" & vbCrLf
            Else
                strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf
            End If

            strSQL &= "    THEN DELETE" & vbCrLf
        End If

        If blnUpdate Then
            ' Matched rows are updated only when their __MODIFIED__ is 1. Clean records in a Sync
            ' cause no write and no output row.
            strSQL &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbCrLf
            strSQL &= "    THEN UPDATE SET d.[fldPaymentDescription] = s.[fldPaymentDescription], d.[fldPaymentActive] = s.[fldPaymentActive], d.[fldPaymentProcess] = s.[fldPaymentProcess], d.[fldPaymentIncludeInTakings] = s.[fldPaymentIncludeInTakings], d.[PaymentConfirmationQuestion] = s.[PaymentConfirmationQuestion], d.[PaymentConfirmationPositiveText] = s.[PaymentConfirmationPositiveText], d.[PaymentConfirmationNegativeText] = s.[PaymentConfirmationNegativeText]" & vbCrLf
        End If

        ' INSERTED gives the new or updated ID and is NULL for deletes. s.__RecordIndex__ is NULL
        ' for deletes too, which ProcessMerge uses to skip them.
        strSQL &= "OUTPUT INSERTED.[fldPaymentID], $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSQL &= "SELECT * FROM @Output"

        Return New SqlCommand(strSQL, scConnection, stTransaction) With {
            .CommandTimeout=DbPcsPayment.SQLTIMEOUT
        }
    End Function

    ''' <summary>
    ''' Deletes through an inner join on the same ID rule as the merge. Rows with a NULL ID are
    ''' removed only if #Source also holds a NULL ID.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const strSQL As String = "DELETE d" & vbCrLf & "FROM [Payments] d" & vbCrLf & "INNER JOIN [#Source] s ON (((d.[fldPaymentID] IS NOT NULL AND s.[fldPaymentID] IS NOT NULL AND d.[fldPaymentID] = s.[fldPaymentID]) OR (d.[fldPaymentID] IS NULL AND s.[fldPaymentID] IS NULL)))"

        Return New SqlCommand(strSQL, scConnection, stTransaction) With {
            .CommandTimeout=DbPcsPayment.SQLTIMEOUT
        }
    End Function

    ''' <summary>
    ''' Wraps the name in brackets and doubles any closing bracket. For example, a]b becomes [a]]b].
    ''' </summary>
    Protected Shared Function EscapeSqlName(strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

    #End Region

    #Region "Loader by index methods"

    ''' <summary>
    ''' Filters with a literal condition, so no parameter is added. Inactive rows are never
    ''' returned.
    ''' </summary>
    Public Shared Function LoadAllActive(scConnection as SQLConnection, Optional stTransaction As SqlTransaction = Nothing) as List(Of DbPcsPayment)
        Using scCommand As SqlCommand = CreateSelect((new string(){"[fldPaymentActive] = 1"}), Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Returns the first active row read whose description matches the given name, ignoring case.
    ''' </summary>
    Public Shared Function LoadByNameCIActive(strName As String, scConnection as SQLConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsPayment
        ' COLLATE forces a case-insensitive comparison whatever the column's own collation is.
        ' With no ORDER BY, which of several matches comes back is not fixed.
        Using scCommand As SqlCommand = CreateSelect((new string(){"[fldPaymentDescription] = @fldPaymentDescription COLLATE SQL_Latin1_General_CP1_CI_AS", "[fldPaymentActive] = 1"}),(new SqlParameter(){CreateParam("@fldPaymentDescription", SqlDbType.VarChar, strName)}),Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scCommand)
        End Using
    End Function

    #End Region
    
    ''' <summary>
    ''' Maps ID to description, including inactive rows when asked. An empty table gives an empty
    ''' dictionary.
    ''' </summary>
    Public Shared Function GetPaymentsDictionary(blnIncludeInactive As Boolean, scConnection as SQLConnection, Optional stTransaction As SQLTransaction = Nothing) As Dictionary(Of Long, String)

        Dim oPaymentsDictionary As New Dictionary(Of Long, String)
        Dim strSQL As String

        If blnIncludeInactive Then
            strSQL = "SELECT [fldPaymentID], [fldPaymentDescription] FROM [Payments]"
        Else
            strSQL = "SELECT [fldPaymentID], [fldPaymentDescription] FROM [Payments] WHERE [fldPaymentActive] = 1"
        End If

        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            Using drReader as SQLDataReader = scCommand.ExecuteReader()
                Try
                    While drReader.Read()
                        ' Dictionary.Add throws ArgumentException if the same ID is read twice.
                        oPaymentsDictionary.Add(drReader(0), drReader(1))
                    End While
                Finally
                    drReader.Close()
                End Try
            End Using
        End Using

        Return oPaymentsDictionary
    End Function

   ''' <summary>
   ''' Returns the ID of an active payment whose description equals strPayment when both are
   ''' upper-cased, or -1 when none matches. With several matches, ExecuteScalar takes the first row
   ''' read.
   ''' </summary>
   Public Shared Function GetPaymentID (strPayment As String, scConnection As SQLConnection, Optional stTransaction As SQLTransaction = Nothing) As Long

        Dim strSQL As String = "SELECT [fldPaymentID] FROM [Payments] WHERE [fldPaymentActive] = 1 AND UPPER([fldPaymentDescription]) = UPPER(@fldPaymentDescription)"
        Dim objResult As Object
        ' -1 is the no-match result, since the function's return variable is used directly.
        GetPaymentID = -1

        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            ' AddWithValue infers NVarChar from the .NET String. A Nothing value is not converted
            ' to DBNull here.
            scCommand.Parameters.AddWithValue("@fldPaymentDescription", strPayment)
            objResult = scCommand.ExecuteScalar()

            ' Checks both Nothing and DBNull, so an empty result or a NULL ID leaves the -1 in
            ' place.
            If Not objResult Is Nothing AndAlso Not TypeOf objResult Is DBNull Then
                GetPaymentID = objResult

            End If
        End Using


    End Function

    #Region "Async loaders"

    ''' <summary>
    ''' Async twin of GetCount. The command stays alive until the awaited scalar finishes, because
    ''' the Await sits inside the Using.
    ''' </summary>
    Public Shared Async Function GetCountAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromScalarAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Async twin of LoadAll. It gives an empty list when the table has no rows.
    ''' </summary>
    Public Shared Async Function LoadAllAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsPayment))
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Async twin of LoadByID. It completes with Nothing when no row has the ID.
    ''' </summary>
    Public Shared Async Function LoadByIDAsync(lngfldPaymentID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsPayment)
        Using scCommand As SqlCommand = CreateSelect((new string(){"[fldPaymentID] = @fldPaymentID"}),(new SqlParameter(){CreateParam("@fldPaymentID", SqlDbType.BigInt, lngfldPaymentID)}), Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandAsync(scCommand)
        End Using
    End Function

    #End Region

    #Region "Async savers"

    ''' <summary>
    ''' Same flag logic as Save. Flags are cleared only after the awaited command finishes, so a
    ''' failed await leaves them set.
    ''' </summary>
    Public Async Function SaveAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task
        If m_blnIsNew Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)

                ' Reads the ID selected from @Output, the same as the sync insert path.
                Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
                    Try
                        If Await drReader.ReadAsync() Then
                            fldPaymentID = drReader(0)
                        End If
                    Finally
                        drReader.Close()
                    End Try
                End Using

                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCommand)
                Await scCommand.ExecuteNonQueryAsync()

                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Function

    ''' <summary>
    ''' Same as Delete: a new object is skipped without a database call.
    ''' </summary>
    Public Async Function DeleteAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task
        If m_blnIsNew Then
            Return
        End If

        Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
            SetParamsDelete(scCommand)
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Same filtering as Save(list): only new or dirty records go to the merge, and delete is
    ''' turned off.
    ''' </summary>
    Public Shared Async Function SaveAsync(lstRecords As List(Of DbPcsPayment), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Dim llstRecords As New LinkedList(Of DbPcsPayment)

        For Each oDbPcsPayment As DbPcsPayment In lstRecords
            If oDbPcsPayment.m_blnIsNew OrElse oDbPcsPayment.m_blnIsDirty Then
                llstRecords.AddLast(oDbPcsPayment)
            End If
        Next oDbPcsPayment

        Return Await BulkMergeAsync(llstRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Async twin of Sync. Payments rows absent from the list are deleted.
    ''' </summary>
    Public Shared Async Function SyncAsync(lstRecords As List(Of DbPcsPayment), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Async twin of the bulk Delete. It returns the server's count of deleted rows.
    ''' </summary>
    Public Shared Async Function DeleteAsync(lstRecords As List(Of DbPcsPayment), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Same create, upload, merge, drop order as BulkMerge, with the same rethrow and flag reset.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(atRecords As DbPcsPayment(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Changes)
        Dim oChanges As Changes
        Dim oException As Exception = Nothing

        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)

        Try
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                oChanges = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch oEx As Exception
            oException = oEx
        Finally
            ' The drop here uses the synchronous DropSourceTempTable. It is skipped after a
            ' failure inside the caller's transaction, as in the sync version.
            If oException Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If oException IsNot Nothing Then
            Throw oException
        End If

        For Each oDbPcsPayment As DbPcsPayment In atRecords
            oDbPcsPayment.m_blnIsNew = False
            oDbPcsPayment.m_blnIsDirty = False
        Next oDbPcsPayment

        Return oChanges
    End Function

    ''' <summary>
    ''' Same steps as BulkDelete, with the create, the copy and the delete awaited.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(atRecords As DbPcsPayment(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Integer)
        Dim intDeleted As Integer
        Dim oException As Exception = Nothing

        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

        Try
            Using dt As DataTable = CreateBulkDeleteTable()
                Dim drRow As DataRow

                For Each oDbPcsPayment As DbPcsPayment In atRecords
                    drRow = dt.NewRow()
                    oDbPcsPayment.SetRowDelete(drRow)
                    dt.Rows.Add(drRow)
                Next oDbPcsPayment

                Using bc As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    bc.DestinationTableName = "#Source"

                    For Each oColumn As DataColumn In dt.Columns
                        bc.ColumnMappings.Add( New SqlBulkCopyColumnMapping( oColumn.ColumnName, oColumn.ColumnName ) )
                    Next oColumn

                    ' The copy must finish before the delete join runs, because the join reads
                    ' #Source.
                    Await bc.WriteToServerAsync(dt)
                End Using
            End Using

            Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                intDeleted = Await scDelete.ExecuteNonQueryAsync()
            End Using
        Catch oEx As Exception
            oException = oEx
        Finally
            If oException Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If oException IsNot Nothing Then
            Throw oException
        End If

        Return intDeleted
    End Function

    ''' <summary>
    ''' Same output handling as ProcessMerge, using asynchronous reads.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(atRecords As DbPcsPayment(), scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Changes)
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        Using drChanges As SqlDataReader = Await scMerge.ExecuteReaderAsync()
            Try
                Dim intIndex As Integer

                While Await drChanges.ReadAsync()
                    ' A NULL index marks a delete row, which has no record in the array to update.
                    If Not drChanges.IsDBNull(2) Then
                        intIndex = drChanges(2)
                        atRecords(intIndex).fldPaymentID = drChanges(0)
                    End If

                    Select Case CStr(drChanges(1)).ToLowerInvariant()
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                End While
            Finally
                drChanges.Close()
            End Try
        End Using

        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Same as UploadMergeRecordsToTemp. Columns are mapped by name for the same reason.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(atRecords As DbPcsPayment(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Using dt As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow

            For Each oDbPcsPayment As DbPcsPayment In atRecords
                drRow = dt.NewRow()
                oDbPcsPayment.SetRowMerge(drRow)
                dt.Rows.Add(drRow)
            Next oDbPcsPayment

            Using bc As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                bc.DestinationTableName = "#Source"

                For Each oColumn As DataColumn In dt.Columns
                    bc.ColumnMappings.Add( New SqlBulkCopyColumnMapping( oColumn.ColumnName, oColumn.ColumnName ) )
                Next oColumn

                Await bc.WriteToServerAsync(dt)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Same table layout as CreateMergeSourceTempTable. The two strings must stay identical, or
    ''' sync and async merges would see different columns.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Const strSQL As String = "CREATE TABLE [#Source] ([fldPaymentID] BIGINT, [fldPaymentDescription] VARCHAR(MAX), [fldPaymentActive] BIT, [fldPaymentProcess] VARCHAR(MAX), [fldPaymentIncludeInTakings] BIT, [PaymentConfirmationQuestion] NVARCHAR(MAX), [PaymentConfirmationPositiveText] NVARCHAR(MAX), [PaymentConfirmationNegativeText] NVARCHAR(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = DbPcsPayment.SQLTIMEOUT

            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Creates the one-column ID table used by BulkDeleteAsync.
    ''' </summary>
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Const strSQL As String = "CREATE TABLE [#Source] ([fldPaymentID] BIGINT)"

        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = DbPcsPayment.SQLTIMEOUT

            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Drops #Source asynchronously. It fails if the table does not exist on this connection.
    ''' </summary>
    Protected Shared Async Function DropSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Const strSQL As String = "DROP TABLE [#Source]"

        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = DbPcsPayment.SQLTIMEOUT

            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    #End Region

    #Region "Async data access helper functions"

    ''' <summary>
    ''' Returns the raw scalar. GetCountAsync converts it to Integer.
    ''' </summary>
    Protected Shared Async Function LoadFromScalarAsync(scCommand As SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync()
    End Function

    ''' <summary>
    ''' Reads at most one row and completes with Nothing when there is none.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(scCommand As SqlCommand) As Task(Of DbPcsPayment)
        Dim oDbPcsPayment As DbPcsPayment = Nothing

        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                If Await drReader.ReadAsync() Then
                    oDbPcsPayment = New DbPcsPayment(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using

        Return oDbPcsPayment
    End Function

    ''' <summary>
    ''' Reads every row into a new object and completes with an empty list when there are no rows.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(scCommand As SqlCommand) As Task(Of List(Of DbPcsPayment))
        Dim oDbPcsPayments As New List(Of DbPcsPayment)

        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                While Await drReader.ReadAsync()
                    oDbPcsPayments.Add(New DbPcsPayment(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using

        Return oDbPcsPayments
    End Function

    #End Region

End Class
