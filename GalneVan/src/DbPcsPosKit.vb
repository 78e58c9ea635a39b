' Maps rows of the PosKit table to change-notifying objects and moves them between memory and SQL
' Server through SqlClient. Single records are read by a data reader constructor and written with
' parameterized INSERT, UPDATE or DELETE commands. A new flag and a dirty flag decide which of
' these Save sends, and both are cleared after a successful write. Lists are written in bulk:
' records are copied with SqlBulkCopy into a connection-scoped temp table named #Source, a MERGE
' or joined DELETE applies them to PosKit, and #Source is then dropped. The column order is shared
' by the select list, the reader constructor, the parameter lists and the bulk tables, so all of
' them must change together; the Async region repeats the same sequences with awaited calls.
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

'''<summary>
'''The PosKit Table
'''</summary>
Public Class DbPcsPosKit
    Implements INotifyPropertyChanged

#Region "INotifyPropertyChanged Implementation"

    ''' <summary>
    ''' Raised by a setter only when the new value differs from the stored one, so bound clients see
    ''' real changes and not repeated assignments of the same value.
    ''' </summary>
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Takes the property name as a plain string that each setter passes literally, so renaming a
    ''' property means updating its string by hand or listeners will watch a stale name.
    ''' </summary>
    Protected Sub RaisePropertyChanged(strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

#End Region

    ''' <summary>
    ''' CommandTimeout is in seconds, so 30 allows 30 seconds per command.
    ''' SqlBulkCopy is not given this value and keeps its own default of 30 seconds.
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30

    ''' <summary>
    ''' Name of the extra bit column in the merge upload table and in #Source. SetRowMerge fills it
    ''' from the dirty flag, and the MERGE update branch fires only for rows where it is 1.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    ''' <summary>
    ''' Counts of rows affected by a bulk merge, one per action reported by the MERGE OUTPUT.
    ''' </summary>
    Public Structure Changes

        ''' <summary>
        ''' Total is computed once here as the sum of the three counts, e.g. 2 inserted, 3 updated
        ''' and 1 deleted give 6. Assigning the public fields later does not recompute it.
        ''' </summary>
        Public Sub New(intInserted As Integer, intUpdated As Integer, intDeleted As Integer)
            Total = intInserted + intUpdated + intDeleted
            Inserted = intInserted
            Updated = intUpdated
            Deleted = intDeleted
        End Sub

        Public Total As Integer

        Public Inserted As Integer

        Public Updated As Integer

        Public Deleted As Integer

    End Structure

    ''' <summary>
    ''' True only for objects built by the parameterless constructor and not yet written; it makes
    ''' Save issue an INSERT and Delete skip the database. Both reader constructors leave it False.
    ''' </summary>
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by every setter except PosKitID when its value changes. Save and the shared Save use it
    ''' to decide whether a loaded record needs writing, and SetRowMerge sends it as the modified
    ''' flag.
    ''' </summary>
    Private m_blnIsDirty As Boolean

    Private m_gPosKitID As Guid
    ''' <summary>
    ''' The primary key. Its setter raises PropertyChanged but leaves the dirty flag unchanged, so
    ''' assigning a new ID to a loaded, otherwise clean record does not make Save write anything.
    ''' </summary>
    Public Property PosKitID() As Guid
        Get
            Return m_gPosKitID
        End Get
        Set
            ' Object.Equals compares boxed values, so equal Guids, equal strings, equal decimals
            ' and two empty nullable values all count as unchanged and raise nothing.
            If Not Object.Equals(m_gPosKitID, value) Then
                m_gPosKitID = value
                RaisePropertyChanged("PosKitID")
            End If
        End Set
    End Property

    Private m_strProductCode As String
    ''' <summary>
    ''' May be Nothing: the reader constructors turn NULL into Nothing, and the write paths turn
    ''' Nothing back into NULL.
    ''' </summary>
    Public Property ProductCode() As String
        Get
            Return m_strProductCode
        End Get
        Set
            If Not Object.Equals(m_strProductCode, value) Then
                m_strProductCode = value
                m_blnIsDirty = True
                RaisePropertyChanged("ProductCode")
            End If
        End Set
    End Property

    Private m_strPosKitDescription As String
    Public Property PosKitDescription() As String
        Get
            Return m_strPosKitDescription
        End Get
        Set
            If Not Object.Equals(m_strPosKitDescription, value) Then
                m_strPosKitDescription = value
                m_blnIsDirty = True
                RaisePropertyChanged("PosKitDescription")
            End If
        End Set
    End Property

    Private m_strPosKitAltDescription As String
    Public Property PosKitAltDescription() As String
        Get
            Return m_strPosKitAltDescription
        End Get
        Set
            If Not Object.Equals(m_strPosKitAltDescription, value) Then
                m_strPosKitAltDescription = value
                m_blnIsDirty = True
                RaisePropertyChanged("PosKitAltDescription")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing means NULL in the column, and clearing an already empty date raises no event because
    ''' two empty nullables compare equal.
    ''' </summary>
    Private m_dPosKitStartDate As Date?
    Public Property PosKitStartDate() As Date?
        Get
            Return m_dPosKitStartDate
        End Get
        Set
            If Not Object.Equals(m_dPosKitStartDate, value) Then
                m_dPosKitStartDate = value
                m_blnIsDirty = True
                RaisePropertyChanged("PosKitStartDate")
            End If
        End Set
    End Property

    Private m_dPosKitEndDate As Date?
    Public Property PosKitEndDate() As Date?
        Get
            Return m_dPosKitEndDate
        End Get
        Set
            If Not Object.Equals(m_dPosKitEndDate, value) Then
                m_dPosKitEndDate = value
                m_blnIsDirty = True
                RaisePropertyChanged("PosKitEndDate")
            End If
        End Set
    End Property

    Private m_blnPosKitDateDependent As Boolean
    Public Property PosKitDateDependent() As Boolean
        Get
            Return m_blnPosKitDateDependent
        End Get
        Set
            If Not Object.Equals(m_blnPosKitDateDependent, value) Then
                m_blnPosKitDateDependent = value
                m_blnIsDirty = True
                RaisePropertyChanged("PosKitDateDependent")
            End If
        End Set
    End Property

    Private m_decPosKitCost As Decimal
    Public Property PosKitCost() As Decimal
        Get
            Return m_decPosKitCost
        End Get
        Set
            If Not Object.Equals(m_decPosKitCost, value) Then
                m_decPosKitCost = value
                m_blnIsDirty = True
                RaisePropertyChanged("PosKitCost")
            End If
        End Set
    End Property

    Private m_blnPosKitAllowInterchange As Boolean
    Public Property PosKitAllowInterchange() As Boolean
        Get
            Return m_blnPosKitAllowInterchange
        End Get
        Set
            If Not Object.Equals(m_blnPosKitAllowInterchange, value) Then
                m_blnPosKitAllowInterchange = value
                m_blnIsDirty = True
                RaisePropertyChanged("PosKitAllowInterchange")
            End If
        End Set
    End Property

    ''' <summary>
    ''' LoadAllActive selects only rows where this column is 1.
    ''' </summary>
    Private m_blnPosKitIsActive As Boolean
    Public Property PosKitIsActive() As Boolean
        Get
            Return m_blnPosKitIsActive
        End Get
        Set
            If Not Object.Equals(m_blnPosKitIsActive, value) Then
                m_blnPosKitIsActive = value
                m_blnIsDirty = True
                RaisePropertyChanged("PosKitIsActive")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing in this class assigns Created or Modified; they are written exactly as the caller
    ''' set them, and a new record keeps Date's default value until set.
    ''' </summary>
    Private m_dPosKitCreated As Date
    Public Property PosKitCreated() As Date
        Get
            Return m_dPosKitCreated
        End Get
        Set
            If Not Object.Equals(m_dPosKitCreated, value) Then
                m_dPosKitCreated = value
                m_blnIsDirty = True
                RaisePropertyChanged("PosKitCreated")
            End If
        End Set
    End Property

    Private m_dPosKitModified As Date
    Public Property PosKitModified() As Date
        Get
            Return m_dPosKitModified
        End Get
        Set
            If Not Object.Equals(m_dPosKitModified, value) Then
                m_dPosKitModified = value
                m_blnIsDirty = True
                RaisePropertyChanged("PosKitModified")
            End If
        End Set
    End Property

    Private m_strPosKitForeColor As String
    Public Property PosKitForeColor() As String
        Get
            Return m_strPosKitForeColor
        End Get
        Set
            If Not Object.Equals(m_strPosKitForeColor, value) Then
                m_strPosKitForeColor = value
                m_blnIsDirty = True
                RaisePropertyChanged("PosKitForeColor")
            End If
        End Set
    End Property

    Private m_strPosKitBackColor As String
    Public Property PosKitBackColor() As String
        Get
            Return m_strPosKitBackColor
        End Get
        Set
            If Not Object.Equals(m_strPosKitBackColor, value) Then
                m_strPosKitBackColor = value
                m_blnIsDirty = True
                RaisePropertyChanged("PosKitBackColor")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing when the column is NULL; written back as NULL by every write path.
    ''' </summary>
    Private m_intPosKitSortOrder As Integer?
    Public Property PosKitSortOrder() As Integer?
        Get
            Return m_intPosKitSortOrder
        End Get
        Set
            If Not Object.Equals(m_intPosKitSortOrder, value) Then
                m_intPosKitSortOrder = value
                m_blnIsDirty = True
                RaisePropertyChanged("PosKitSortOrder")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Creates an unsaved record with a fresh random Guid as its key, so the key is known before
    ''' the INSERT and the bulk merge can match on it. Every other field keeps its default (Nothing
    ''' strings and nullables, False booleans, zero cost, Date's default). The record is not marked
    ''' dirty, but the new flag alone makes Save insert it.
    ''' </summary>
    Public Sub New()

        m_gPosKitID = Guid.NewGuid()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads columns by fixed position 0 to 14, which must match the select list built in
    ''' CreateSelect; the Load methods use it. ProductCode, both dates, both colors and the sort
    ''' order are checked for DBNull, while the other columns are converted directly and so are
    ''' expected to hold values. The record comes back neither new nor dirty, so Save will update it
    ''' only after a property changes.
    ''' </summary>
    Protected Sub New(ByVal drReader As SqlDataReader)

        ' DirectCast performs no conversion, so the column must already be a uniqueidentifier.
        m_gPosKitID = DirectCast(drReader(0), Guid)
        m_strProductCode = CStr(If(drReader.IsDBNull(1), Nothing, drReader(1)))
        m_strPosKitDescription = CStr(drReader(2))
        m_strPosKitAltDescription = CStr(drReader(3))
        m_dPosKitStartDate = If(drReader.IsDBNull(4), CType(Nothing, Date?), CDate(drReader(4)))
        m_dPosKitEndDate = If(drReader.IsDBNull(5), CType(Nothing, Date?), CDate(drReader(5)))
        m_blnPosKitDateDependent = CBool(drReader(6))
        m_decPosKitCost = CDec(drReader(7))
        m_blnPosKitAllowInterchange = CBool(drReader(8))
        m_blnPosKitIsActive = CBool(drReader(9))
        m_dPosKitCreated = CDate(drReader(10))
        m_dPosKitModified = CDate(drReader(11))
        m_strPosKitForeColor = CStr(If(drReader.IsDBNull(12), Nothing, drReader(12)))
        m_strPosKitBackColor = CStr(If(drReader.IsDBNull(13), Nothing, drReader(13)))
        m_intPosKitSortOrder = If(drReader.IsDBNull(14), CType(Nothing, Integer?), CInt(drReader(14)))

    End Sub

    ''' <summary>
    ''' For readers whose column set or order differs from CreateSelect, such as joins. A field is
    ''' read only when Ordinals found its column; a missing column leaves that field at its default,
    ''' such as Nothing or False. The key is not generated here, so a reader without a key column
    ''' leaves the key unassigned. The record comes back neither new nor dirty.
    ''' </summary>
    Public Sub New(ByVal drReader As SqlDataReader, ByVal oOrdinals As Ordinals)
        If oOrdinals.FieldPosKitID > -1 Then
            m_gPosKitID = DirectCast(drReader(oOrdinals.FieldPosKitID), Guid)
        End If

        If oOrdinals.FieldProductCode > -1 Then
            m_strProductCode = CStr(If(drReader.IsDBNull(oOrdinals.FieldProductCode), Nothing, drReader(oOrdinals.FieldProductCode)))
        End If

        If oOrdinals.FieldPosKitDescription > -1 Then
            m_strPosKitDescription = CStr(drReader(oOrdinals.FieldPosKitDescription))
        End If

        If oOrdinals.FieldPosKitAltDescription > -1 Then
            m_strPosKitAltDescription = CStr(drReader(oOrdinals.FieldPosKitAltDescription))
        End If

        If oOrdinals.FieldPosKitStartDate > -1 Then
            m_dPosKitStartDate = If(drReader.IsDBNull(oOrdinals.FieldPosKitStartDate), CType(Nothing, Date?), CDate(drReader(oOrdinals.FieldPosKitStartDate)))
        End If

        If oOrdinals.FieldPosKitEndDate > -1 Then
            m_dPosKitEndDate = If(drReader.IsDBNull(oOrdinals.FieldPosKitEndDate), CType(Nothing, Date?), CDate(drReader(oOrdinals.FieldPosKitEndDate)))
        End If

        If oOrdinals.FieldPosKitDateDependent > -1 Then
            m_blnPosKitDateDependent = CBool(drReader(oOrdinals.FieldPosKitDateDependent))
        End If

        If oOrdinals.FieldPosKitCost > -1 Then
            m_decPosKitCost = CDec(drReader(oOrdinals.FieldPosKitCost))
        End If

        If oOrdinals.FieldPosKitAllowInterchange > -1 Then
            m_blnPosKitAllowInterchange = CBool(drReader(oOrdinals.FieldPosKitAllowInterchange))
        End If

        If oOrdinals.FieldPosKitIsActive > -1 Then
            m_blnPosKitIsActive = CBool(drReader(oOrdinals.FieldPosKitIsActive))
        End If

        If oOrdinals.FieldPosKitCreated > -1 Then
            m_dPosKitCreated = CDate(drReader(oOrdinals.FieldPosKitCreated))
        End If

        If oOrdinals.FieldPosKitModified > -1 Then
            m_dPosKitModified = CDate(drReader(oOrdinals.FieldPosKitModified))
        End If

        If oOrdinals.FieldPosKitForeColor > -1 Then
            m_strPosKitForeColor = CStr(If(drReader.IsDBNull(oOrdinals.FieldPosKitForeColor), Nothing, drReader(oOrdinals.FieldPosKitForeColor)))
        End If

        If oOrdinals.FieldPosKitBackColor > -1 Then
            m_strPosKitBackColor = CStr(If(drReader.IsDBNull(oOrdinals.FieldPosKitBackColor), Nothing, drReader(oOrdinals.FieldPosKitBackColor)))
        End If

        If oOrdinals.FieldPosKitSortOrder > -1 Then
            m_intPosKitSortOrder = If(drReader.IsDBNull(oOrdinals.FieldPosKitSortOrder), CType(Nothing, Integer?), CInt(drReader(oOrdinals.FieldPosKitSortOrder)))
        End If


    End Sub

    ''' <summary>
    ''' Looks up the reader position of each PosKit column once, so that many rows can then be read
    ''' by ordinal without repeating the name lookups.
    ''' </summary>
    Public NotInheritable Class Ordinals

        ''' <summary>
        ''' Names are compared lowercased, so case differences between the query and these names do
        ''' not matter. The optional prefix goes before each name; for example, prefix "pk_" finds
        ''' the key in a column named PK_PosKitID. IndexOf gives -1 for an absent column and the
        ''' first position when a name occurs twice.
        ''' </summary>
        Public Sub New(ByVal drReader As SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
            Dim lstColumns = New List(Of String)
            For i = 0 To drReader.FieldCount - 1
                lstColumns.Add(drReader.GetName(i).ToLower())
            Next

            ' If(strFieldPrefix, String.Empty) turns a Nothing prefix into no prefix, so the
            ' lookup then uses the bare column name.
            FieldPosKitID = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) + "PosKitID").ToLower())
            FieldProductCode = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) + "ProductCode").ToLower())
            FieldPosKitDescription = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) + "PosKitDescription").ToLower())
            FieldPosKitAltDescription = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) + "PosKitAltDescription").ToLower())
            FieldPosKitStartDate = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) + "PosKitStartDate").ToLower())
            FieldPosKitEndDate = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) + "PosKitEndDate").ToLower())
            FieldPosKitDateDependent = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) + "PosKitDateDependent").ToLower())
            FieldPosKitCost = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) + "PosKitCost").ToLower())
            FieldPosKitAllowInterchange = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) + "PosKitAllowInterchange").ToLower())
            FieldPosKitIsActive = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) + "PosKitIsActive").ToLower())
            FieldPosKitCreated = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) + "PosKitCreated").ToLower())
            FieldPosKitModified = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) + "PosKitModified").ToLower())
            FieldPosKitForeColor = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) + "PosKitForeColor").ToLower())
            FieldPosKitBackColor = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) + "PosKitBackColor").ToLower())
            FieldPosKitSortOrder = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) + "PosKitSortOrder").ToLower())

        End Sub

        ''' <summary>
        ''' Each field holds a zero-based column position, or -1 when the reader has no such column;
        ''' the two-argument constructor skips every field at -1.
        ''' </summary>
        Public FieldPosKitID As Integer
        Public FieldProductCode As Integer
        Public FieldPosKitDescription As Integer
        Public FieldPosKitAltDescription As Integer
        Public FieldPosKitStartDate As Integer
        Public FieldPosKitEndDate As Integer
        Public FieldPosKitDateDependent As Integer
        Public FieldPosKitCost As Integer
        Public FieldPosKitAllowInterchange As Integer
        Public FieldPosKitIsActive As Integer
        Public FieldPosKitCreated As Integer
        Public FieldPosKitModified As Integer
        Public FieldPosKitForeColor As Integer
        Public FieldPosKitBackColor As Integer
        Public FieldPosKitSortOrder As Integer
    End Class


    ''' <summary>
    ''' Bracketed column names in the same order as the select list and the positions read by the
    ''' reader constructor.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields() As String = {"[PosKitID]", "[ProductCode]", "[PosKitDescription]", "[PosKitAltDescription]", "[PosKitStartDate]", "[PosKitEndDate]", "[PosKitDateDependent]", "[PosKitCost]", "[PosKitAllowInterchange]", "[PosKitIsActive]", "[PosKitCreated]", "[PosKitModified]", "[PosKitForeColor]", "[PosKitBackColor]", "[PosKitSortOrder]"}

    ''' <summary>
    ''' Parameters are set by position, so the index order here must match the order in which
    ''' CreateInsert adds them, not their names. Nothing strings and empty nullables become
    ''' DBNull.Value so the column is written as NULL.
    ''' </summary>
    Protected Sub SetParamsInsert(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gPosKitID
        ' If with a Nothing string or an empty nullable returns the second operand; CObj makes
        ' both operands Object so that DBNull can be the result.
        scCommand.Parameters(1).Value = If(m_strProductCode, CObj(DBNull.Value))
        scCommand.Parameters(2).Value = m_strPosKitDescription
        scCommand.Parameters(3).Value = m_strPosKitAltDescription
        scCommand.Parameters(4).Value = If(m_dPosKitStartDate, CObj(DBNull.Value))
        scCommand.Parameters(5).Value = If(m_dPosKitEndDate, CObj(DBNull.Value))
        scCommand.Parameters(6).Value = m_blnPosKitDateDependent
        scCommand.Parameters(7).Value = m_decPosKitCost
        scCommand.Parameters(8).Value = m_blnPosKitAllowInterchange
        scCommand.Parameters(9).Value = m_blnPosKitIsActive
        scCommand.Parameters(10).Value = m_dPosKitCreated
        scCommand.Parameters(11).Value = m_dPosKitModified
        scCommand.Parameters(12).Value = If(m_strPosKitForeColor, CObj(DBNull.Value))
        scCommand.Parameters(13).Value = If(m_strPosKitBackColor, CObj(DBNull.Value))
        scCommand.Parameters(14).Value = If(m_intPosKitSortOrder, CObj(DBNull.Value))
    End Sub

    ''' <summary>
    ''' Uses the same positional layout as SetParamsInsert: position 0 is the key used by the WHERE
    ''' clause of CreateUpdate, and the rest fill the SET list.
    ''' </summary>
    Protected Sub SetParamsUpdate(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gPosKitID
        scCommand.Parameters(1).Value = If(m_strProductCode, CObj(DBNull.Value))
        scCommand.Parameters(2).Value = m_strPosKitDescription
        scCommand.Parameters(3).Value = m_strPosKitAltDescription
        scCommand.Parameters(4).Value = If(m_dPosKitStartDate, CObj(DBNull.Value))
        scCommand.Parameters(5).Value = If(m_dPosKitEndDate, CObj(DBNull.Value))
        scCommand.Parameters(6).Value = m_blnPosKitDateDependent
        scCommand.Parameters(7).Value = m_decPosKitCost
        scCommand.Parameters(8).Value = m_blnPosKitAllowInterchange
        scCommand.Parameters(9).Value = m_blnPosKitIsActive
        scCommand.Parameters(10).Value = m_dPosKitCreated
        scCommand.Parameters(11).Value = m_dPosKitModified
        scCommand.Parameters(12).Value = If(m_strPosKitForeColor, CObj(DBNull.Value))
        scCommand.Parameters(13).Value = If(m_strPosKitBackColor, CObj(DBNull.Value))
        scCommand.Parameters(14).Value = If(m_intPosKitSortOrder, CObj(DBNull.Value))
    End Sub

    ''' <summary>
    ''' Only the key is needed; CreateDelete's single parameter sits at position 0.
    ''' </summary>
    Protected Sub SetParamsDelete(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gPosKitID
    End Sub

    ''' <summary>
    ''' Fills a row built by CreateBulkMergeTable, whose columns follow this index order. Position
    ''' 15 is the modified flag column. The identity column that #Source has before the flag is not
    ''' in the DataTable, and the name-based bulk copy mappings skip it, so the server numbers those
    ''' rows itself.
    ''' </summary>
    Protected Sub SetRowMerge(ByVal drRow As DataRow)
        drRow(0) = m_gPosKitID
        drRow(1) = If(m_strProductCode, CObj(DBNull.Value))
        drRow(2) = m_strPosKitDescription
        drRow(3) = m_strPosKitAltDescription
        drRow(4) = If(m_dPosKitStartDate, CObj(DBNull.Value))
        drRow(5) = If(m_dPosKitEndDate, CObj(DBNull.Value))
        drRow(6) = m_blnPosKitDateDependent
        drRow(7) = m_decPosKitCost
        drRow(8) = m_blnPosKitAllowInterchange
        drRow(9) = m_blnPosKitIsActive
        drRow(10) = m_dPosKitCreated
        drRow(11) = m_dPosKitModified
        drRow(12) = If(m_strPosKitForeColor, CObj(DBNull.Value))
        drRow(13) = If(m_strPosKitBackColor, CObj(DBNull.Value))
        drRow(14) = If(m_intPosKitSortOrder, CObj(DBNull.Value))
        ' Writes the dirty flag, not the new flag: a new record with no property changes uploads 0
        ' here. This matters only for the UPDATE branch, because the MERGE insert branch does not
        ' read the flag.
        drRow(15) = m_blnIsDirty
    End Sub

    ''' <summary>
    ''' Fills the single key column of the table built by CreateBulkDeleteTable.
    ''' </summary>
    Protected Sub SetRowDelete(ByVal drRow As DataRow)
        drRow(0) = m_gPosKitID
    End Sub

    ''' <summary>
    ''' Counts every row, since no filter is passed, and converts the scalar COUNT(*) result to
    ''' Integer.
    ''' </summary>
    Public Shared Function GetCount(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Using scCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CInt(LoadFromScalar(scCommand))
        End Using
    End Function

    ''' <summary>
    ''' Reads every row with no filter or ordering, so the list order is whatever the server
    ''' returns.
    ''' </summary>
    Public Shared Function LoadAll(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosKit)
        Using scCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' The key goes in as a typed parameter. A missing key yields Nothing rather than an exception,
    ''' because LoadFromCommand builds an object only when a row is read.
    ''' </summary>
    Public Shared Function LoadByID(ByVal gPosKitID As Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As DbPcsPosKit
        Using scCommand = CreateSelect(New String() {"[PosKitID] = @PosKitID"}, New SqlParameter() {CreateParam("@PosKitID", SqlDbType.UniqueIdentifier, gPosKitID)}, Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' A new record is inserted, a loaded dirty record is updated, and a loaded clean record causes
    ''' no database call. Both flags are cleared only after ExecuteNonQuery returns, so a failed
    ''' command leaves the record still new or dirty for a retry. The affected-row count is not
    ''' checked, so an update that matches no row raises no error.
    ''' </summary>
    Public Sub Save(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        If m_blnIsNew Then
            Using scCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                scCommand.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            Using scCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCommand)
                scCommand.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If

    End Sub

    ''' <summary>
    ''' A record that was never saved is skipped. The flags are not changed after deleting, so the
    ''' object still counts as saved, and a later Save would update it rather than insert it.
    ''' </summary>
    Public Sub Delete(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        If Not m_blnIsNew Then
            Using scCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                scCommand.ExecuteNonQuery()
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Uploads only new or dirty records and merges them with insert and update enabled and delete
    ''' disabled, so table rows missing from the list are left alone. An empty selection still
    ''' creates, fills and drops #Source and runs the MERGE, returning zero counts.
    ''' </summary>
    Public Shared Function Save(ByVal lstRecords As List(Of DbPcsPosKit), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        Dim lstDirty As New LinkedList(Of DbPcsPosKit)
        For Each rec In lstRecords
            ' Reads the private flags of other instances, which shared code in the same class is
            ' allowed to do.
            If rec.m_blnIsNew OrElse rec.m_blnIsDirty Then
                lstDirty.AddLast(rec)
            End If
        Next
        Return BulkMerge(lstDirty.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Makes the table match the list: every record is uploaded, and the MERGE runs with delete
    ''' enabled and no partition, so any row whose key is not in the list is removed. Example: the
    ''' table holds A, B and C, and the list holds a clean A and a new D. A matches but has flag 0
    ''' and is not updated, D is inserted, and B and C are deleted, giving 1 inserted, 0 updated, 2
    ''' deleted, Total 3. An empty list deletes every row.
    ''' </summary>
    Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsPosKit), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Deletes by key through the temp table. Keys in the list that are not in the table are
    ''' ignored and do not count in the result, and the records' flags are not changed.
    ''' </summary>
    Public Shared Function Delete(ByVal lstRecords As List(Of DbPcsPosKit), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' The order is fixed: create #Source, upload, run the MERGE, then drop #Source. Because
    ''' #Source lives on the connection, two bulk operations must not overlap on one connection, and
    ''' a #Source left behind makes the next create fail.
    ''' </summary>
    Protected Shared Function BulkMerge(ByVal atRecords As DbPcsPosKit(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
        Dim ts As Changes
        Dim err As Exception = Nothing

        ' Runs outside the Try, so a failed create throws straight to the caller and no DROP is
        ' attempted on a table that was never made.
        CreateMergeSourceTempTable(scConnection, stTransaction)
        Try
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)
            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                ts = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch exc As Exception
            err = exc
        Finally
            ' Drops the table after success, and after a failure only when there is no
            ' transaction. Inside a transaction, a failure leaves #Source in place, and the same
            ' connection cannot run another bulk call until the table is gone.
            If err Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        ' The caught exception is thrown again after cleanup, and in that case the record flags
        ' are not cleared.
        If Not err Is Nothing Then Throw err

        ' Reached only after success. Every uploaded record, including a clean one passed in by
        ' Sync, is marked saved and clean; records not in the array are not touched.
        For Each rec In atRecords
            rec.m_blnIsNew = False
            rec.m_blnIsDirty = False
        Next
        Return ts
    End Function

    ''' <summary>
    ''' Follows the same create, upload, act, drop order as BulkMerge, but #Source holds only keys
    ''' and the action is a joined DELETE. The returned number is the count from ExecuteNonQuery,
    ''' that is, the table rows actually removed, so a key listed twice still removes and counts its
    ''' row once.
    ''' </summary>
    Protected Shared Function BulkDelete(ByVal atRecords As DbPcsPosKit(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Integer
        Dim intAffected As Integer
        Dim err As Exception = Nothing

        CreateDeleteSourceTempTable(scConnection, stTransaction)
        Try
            Using dt = CreateBulkDeleteTable()
                For Each rec In atRecords
                    Dim dr = dt.NewRow()
                    rec.SetRowDelete(dr)
                    dt.Rows.Add(dr)
                Next

                ' The transaction is passed along because SqlClient rejects work on a connection
                ' with an open local transaction unless that work carries the transaction.
                Using scBulk As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    scBulk.DestinationTableName = "#Source"

                    ' Columns are mapped by name, so the DataTable's column order need not match
                    ' #Source.
                    For Each col As DataColumn In dt.Columns
                        scBulk.ColumnMappings.Add(New SqlBulkCopyColumnMapping(col.ColumnName, col.ColumnName))
                    Next

                    scBulk.WriteToServer(dt)
                End Using
            End Using

            Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                intAffected = scDelete.ExecuteNonQuery()
            End Using
        Catch exc As Exception
            err = exc
        Finally
            If err Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If Not err Is Nothing Then Throw err

        Return intAffected
    End Function

    ''' <summary>
    ''' Executes the MERGE batch and counts the rows returned by its closing SELECT. $action yields
    ''' INSERT, UPDATE or DELETE for each affected row; lowercasing makes the comparison
    ''' case-insensitive, and any other value is ignored. Only the first column is read, and
    ''' atRecords, the connection and the transaction are not used. Example: output rows INSERT,
    ''' UPDATE, INSERT give Changes(2, 1, 0) with Total 3.
    ''' </summary>
    Protected Shared Function ProcessMerge(ByVal atRecords As DbPcsPosKit(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
        Dim intInserted = 0
        Dim intUpdated = 0
        Dim intDeleted = 0

        Using dr = scMerge.ExecuteReader()
            Try
                While dr.Read()
                    Select Case CStr(dr(0)).ToLowerInvariant()
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                End While
            Finally
                dr.Close()
            End Try
        End Using

        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Builds one DataTable row per record in array order, then streams the table into #Source in a
    ''' single bulk copy. #Source must already exist, as created by CreateMergeSourceTempTable on
    ''' the same connection and transaction.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords As DbPcsPosKit(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Using dt As DataTable = CreateBulkMergeTable()
            Dim dr As DataRow
            For Each rec In atRecords
                dr = dt.NewRow()
                rec.SetRowMerge(dr)
                dt.Rows.Add(dr)
            Next

            Using scBulk As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                scBulk.DestinationTableName = "#Source"

                For Each col As DataColumn In dt.Columns
                    scBulk.ColumnMappings.Add(New SqlBulkCopyColumnMapping(col.ColumnName, col.ColumnName))
                Next

                scBulk.WriteToServer(dt)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The column types mirror PosKit's columns, with MAX lengths for text. __RecordIndex__ is an
    ''' identity starting at 0 with step 1 that the MERGE OUTPUT returns. The modified flag is NOT
    ''' NULL, so every uploaded row must carry it, which SetRowMerge does.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' The flag name is placed in brackets by plain concatenation, so the constant must not
        ' contain a closing bracket.
        Dim strCreate As String = "CREATE TABLE [#Source] ([PosKitID] UNIQUEIDENTIFIER, [ProductCode] VARCHAR(MAX), [PosKitDescription] NVARCHAR(MAX), [PosKitAltDescription] NVARCHAR(MAX), [PosKitStartDate] DATETIME, [PosKitEndDate] DATETIME, [PosKitDateDependent] BIT, [PosKitCost] DECIMAL(29,9), [PosKitAllowInterchange] BIT, [PosKitIsActive] BIT, [PosKitCreated] DATETIME, [PosKitModified] DATETIME, [PosKitForeColor] VARCHAR(MAX), [PosKitBackColor] VARCHAR(MAX), [PosKitSortOrder] INT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] BIT NOT NULL)"

        Using scCommand As New SqlCommand(strCreate, scConnection, stTransaction)
            scCommand.CommandTimeout = DbPcsPosKit.SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Holds only the key column, matching CreateBulkDeleteTable.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Dim strCreate As String = "CREATE TABLE [#Source] ([PosKitID] UNIQUEIDENTIFIER)"

        Using scCommand As New SqlCommand(strCreate, scConnection, stTransaction)
            scCommand.CommandTimeout = DbPcsPosKit.SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Shared by the merge and delete paths, since both use the same temp table name, #Source.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Dim strDrop As String = "DROP TABLE [#Source]"

        Using scCommand As New SqlCommand(strDrop, scConnection, stTransaction)
            scCommand.CommandTimeout = DbPcsPosKit.SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' The columns here must keep the order in which SetRowMerge writes by index, and their names
    ''' must match #Source for the bulk copy mappings. The nullable dates and sort order use their
    ''' underlying types, because a DataTable column stores missing values as DBNull. The
    ''' DataTable's own name is not used, since the bulk copy targets #Source.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim dt As New DataTable("PosKit")
        With dt.Columns
            .Add("PosKitID", GetType(Guid))
            .Add("ProductCode", GetType(String))
            .Add("PosKitDescription", GetType(String))
            .Add("PosKitAltDescription", GetType(String))
            .Add("PosKitStartDate", GetType(Date))
            .Add("PosKitEndDate", GetType(Date))
            .Add("PosKitDateDependent", GetType(Boolean))
            .Add("PosKitCost", GetType(Decimal))
            .Add("PosKitAllowInterchange", GetType(Boolean))
            .Add("PosKitIsActive", GetType(Boolean))
            .Add("PosKitCreated", GetType(Date))
            .Add("PosKitModified", GetType(Date))
            .Add("PosKitForeColor", GetType(String))
            .Add("PosKitBackColor", GetType(String))
            .Add("PosKitSortOrder", GetType(Integer))
            .Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        End With

        Return dt
    End Function

    ''' <summary>
    ''' A single Guid column whose name matches the key column of the delete layout of #Source.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dt As New DataTable("PosKit")
        With dt.Columns
            .Add("PosKitID", GetType(Guid))
        End With

        Return dt
    End Function

    ''' <summary>
    ''' ExecuteScalar returns the first column of the first row, which for CreateCount is the count.
    ''' </summary>
    Protected Shared Function LoadFromScalar(ByVal scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar()
    End Function

    ''' <summary>
    ''' Reads at most the first row and ignores any further rows. The reader is closed in Finally
    ''' before the Using disposes it, and Nothing is returned when there is no row.
    ''' </summary>
    Protected Shared Function LoadFromCommand(ByVal scCommand As SqlCommand) As DbPcsPosKit
        Dim oInstance As DbPcsPosKit = Nothing

        Using drReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then
                    oInstance = New DbPcsPosKit(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using

        Return oInstance
    End Function

    ''' <summary>
    ''' Builds one object per row in reader order with the fixed-position constructor, so the
    ''' command must select the columns in CreateSelect's order.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlCommand) As List(Of DbPcsPosKit)
        Dim lstRecords As New List(Of DbPcsPosKit)

        Using drReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsPosKit(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using

        Return lstRecords
    End Function

    ''' <summary>
    ''' Creates a typed parameter with its value already set, for conditions passed into
    ''' CreateSelect or CreateCount.
    ''' </summary>
    Protected Shared Function CreateParam(ByVal strName As String, ByVal sdtType As SqlDbType, ByVal objValue As Object) As SqlParameter
        Return New SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function

    ''' <summary>
    ''' Builds SELECT COUNT(*) with optional filters joined by AND, in the same WHERE format as
    ''' CreateSelect. Both callers shown pass no filter.
    ''' </summary>
    Protected Shared Function CreateCount(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSelect As String = "SELECT COUNT(*)" & vbCrLf &
        "FROM [PosKit]"

        If Not astrWhere Is Nothing AndAlso astrWhere.Length > 0 Then
            ' Each condition is wrapped in parentheses; for example, {"A = 1", "B = 2"} gives
            ' WHERE (A = 1) AND (B = 2) across two lines, so an OR inside one condition stays
            ' inside it. Conditions are inserted as raw SQL, so values belong in aspParams.
            strSelect += vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If

        Dim scSelect As New SqlCommand(strSelect, scConnection, stTransaction)
        scSelect.CommandTimeout = DbPcsPosKit.SQLTIMEOUT

        If Not aspParams Is Nothing AndAlso aspParams.Length > 0 Then
            scSelect.Parameters.AddRange(aspParams)
        End If

        Return scSelect
    End Function

    ''' <summary>
    ''' The overload without a row limit; it passes -1, which selects every matching row.
    ''' </summary>
    Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal astrSort As String(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' A negative limit means no TOP, and any other value becomes TOP (n): 0 returns no rows, and 5
    ''' gives SELECT TOP (5). Filters are ANDed as in CreateCount, and sort expressions are joined
    ''' with commas into ORDER BY. The column list fixes the positions read by the reader
    ''' constructor.
    ''' </summary>
    Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal astrSort As String(), ByVal intLimit As Integer, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strLimit As String
        If intLimit < 0 Then
            strLimit = "SELECT "
        Else
            strLimit = "SELECT TOP (" & intLimit & ") "
        End If

        Dim strSelect As String = strLimit & "[PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder]" & vbCrLf &
        "FROM [PosKit]"

        If Not astrWhere Is Nothing AndAlso astrWhere.Length > 0 Then
            strSelect += vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If

        If Not astrSort Is Nothing AndAlso astrSort.Length > 0 Then
            ' Sort strings go in as raw SQL, e.g. {"[PosKitSortOrder]", "[PosKitDescription]
            ' DESC"}.
            strSelect += vbCrLf & "ORDER BY " & String.Join(", ", astrSort)
        End If

        Dim scSelect As New SqlCommand(strSelect, scConnection, stTransaction)
        scSelect.CommandTimeout = DbPcsPosKit.SQLTIMEOUT

        ' A SqlParameter can belong to only one collection, so each command needs freshly created
        ' parameters, as LoadByID builds them.
        If Not aspParams Is Nothing AndAlso aspParams.Length > 0 Then
            scSelect.Parameters.AddRange(aspParams)
        End If

        Return scSelect
    End Function

    ''' <summary>
    ''' Parameters are created without values, in the same order as the column list; SetParamsInsert
    ''' fills them by position before execution. The command is returned to the caller, whose Using
    ''' disposes it.
    ''' </summary>
    Protected Shared Function CreateInsert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strInsert As String = "INSERT INTO [PosKit] ([PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder])" & vbCrLf &
        "VALUES (@PosKitID, @ProductCode, @PosKitDescription, @PosKitAltDescription, @PosKitStartDate, @PosKitEndDate, @PosKitDateDependent, @PosKitCost, @PosKitAllowInterchange, @PosKitIsActive, @PosKitCreated, @PosKitModified, @PosKitForeColor, @PosKitBackColor, @PosKitSortOrder)"

        Dim scInsert As New SqlCommand(strInsert, scConnection, stTransaction)
        scInsert.CommandTimeout = DbPcsPosKit.SQLTIMEOUT
        With scInsert.Parameters
            .Add("@PosKitID", SqlDbType.UniqueIdentifier)
            .Add("@ProductCode", SqlDbType.VarChar)
            .Add("@PosKitDescription", SqlDbType.NVarChar)
            .Add("@PosKitAltDescription", SqlDbType.NVarChar)
            .Add("@PosKitStartDate", SqlDbType.DateTime)
            .Add("@PosKitEndDate", SqlDbType.DateTime)
            .Add("@PosKitDateDependent", SqlDbType.Bit)
            .Add("@PosKitCost", SqlDbType.Decimal)
            .Add("@PosKitAllowInterchange", SqlDbType.Bit)
            .Add("@PosKitIsActive", SqlDbType.Bit)
            .Add("@PosKitCreated", SqlDbType.DateTime)
            .Add("@PosKitModified", SqlDbType.DateTime)
            .Add("@PosKitForeColor", SqlDbType.Char)
            .Add("@PosKitBackColor", SqlDbType.Char)
            .Add("@PosKitSortOrder", SqlDbType.Int)
        End With

        Return scInsert
    End Function

    ''' <summary>
    ''' Writes every non-key column from the record, whatever actually changed, matching on the key.
    ''' The parameters are added in SetParamsUpdate's positional order, with the key first even
    ''' though it appears last in the SQL.
    ''' </summary>
    Protected Shared Function CreateUpdate(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strUpdate As String = "UPDATE [PosKit]" & vbCrLf &
        "SET [ProductCode] = @ProductCode, [PosKitDescription] = @PosKitDescription, [PosKitAltDescription] = @PosKitAltDescription, [PosKitStartDate] = @PosKitStartDate, [PosKitEndDate] = @PosKitEndDate, [PosKitDateDependent] = @PosKitDateDependent, [PosKitCost] = @PosKitCost, [PosKitAllowInterchange] = @PosKitAllowInterchange, [PosKitIsActive] = @PosKitIsActive, [PosKitCreated] = @PosKitCreated, [PosKitModified] = @PosKitModified, [PosKitForeColor] = @PosKitForeColor, [PosKitBackColor] = @PosKitBackColor, [PosKitSortOrder] = @PosKitSortOrder" & vbCrLf &
        "WHERE ([PosKitID] = @PosKitID)"

        Dim scUpdate As New SqlCommand(strUpdate, scConnection, stTransaction)
        scUpdate.CommandTimeout = DbPcsPosKit.SQLTIMEOUT
        With scUpdate.Parameters
            .Add("@PosKitID", SqlDbType.UniqueIdentifier)
            .Add("@ProductCode", SqlDbType.VarChar)
            .Add("@PosKitDescription", SqlDbType.NVarChar)
            .Add("@PosKitAltDescription", SqlDbType.NVarChar)
            .Add("@PosKitStartDate", SqlDbType.DateTime)
            .Add("@PosKitEndDate", SqlDbType.DateTime)
            .Add("@PosKitDateDependent", SqlDbType.Bit)
            .Add("@PosKitCost", SqlDbType.Decimal)
            .Add("@PosKitAllowInterchange", SqlDbType.Bit)
            .Add("@PosKitIsActive", SqlDbType.Bit)
            .Add("@PosKitCreated", SqlDbType.DateTime)
            .Add("@PosKitModified", SqlDbType.DateTime)
            .Add("@PosKitForeColor", SqlDbType.Char)
            .Add("@PosKitBackColor", SqlDbType.Char)
            .Add("@PosKitSortOrder", SqlDbType.Int)
        End With

        Return scUpdate
    End Function

    ''' <summary>
    ''' Deletes by key only; SetParamsDelete fills the single parameter.
    ''' </summary>
    Protected Shared Function CreateDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strDelete As String = "DELETE FROM [PosKit]" & vbCrLf &
        "WHERE [PosKitID] = @PosKitID"

        Dim scDelete As New SqlCommand(strDelete, scConnection, stTransaction)
        scDelete.CommandTimeout = DbPcsPosKit.SQLTIMEOUT
        With scDelete.Parameters
            .Add("@PosKitID", SqlDbType.UniqueIdentifier)
        End With

        Return scDelete
    End Function

    ''' <summary>
    ''' Builds one batch: declare a table variable, MERGE #Source into PosKit on the key, record
    ''' each action with OUTPUT, then SELECT the recorded rows so that ProcessMerge can count them.
    ''' Each flag adds its own WHEN clause. Both callers shown pass Nothing for the partition
    ''' fields.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal astrPartitionFields As String(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strMergePrefix As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf &
        "MERGE INTO [PosKit] AS d" & vbCrLf &
        "USING [#Source] AS s" & vbCrLf &
        "ON (((d.[PosKitID] IS NOT NULL AND s.[PosKitID] IS NOT NULL AND d.[PosKitID] = s.[PosKitID]) OR (d.[PosKitID] IS NULL AND s.[PosKitID] IS NULL)))" & vbCrLf

        Dim strMergeInsert As String = ""

        Dim strMergeDelete As String = ""

        Dim strMergeUpdate As String = ""

        ' OUTPUT goes into the table variable, and the separate SELECT returns those rows as a
        ' result set for ExecuteReader, one row per affected target row.
        Dim strMergeOutput As String = "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf &
        "SELECT * FROM @Output"


        ' With partition fields such as {"ProductCode"}, the ON clause gets AND (d.[ProductCode] =
        ' s.[ProductCode]) on the next line, so matching also requires those fields to agree.
        If Not astrPartitionFields Is Nothing AndAlso astrPartitionFields.Length > 0 Then
            strMergePrefix += "AND (" & String.Join(") AND (", Array.ConvertAll(astrPartitionFields, Function(strField) "d." & DbPcsPosKit.EscapeSqlName(strField) & " = s." & DbPcsPosKit.EscapeSqlName(strField))) & ")" & vbCrLf
        End If

        ' Target rows with no matching key are created from every #Source column except the index
        ' and the flag; the flag is not consulted, so every unmatched upload is inserted.
        If blnInsert Then
            strMergeInsert += "WHEN NOT MATCHED BY TARGET" & vbCrLf
            strMergeInsert += "    THEN INSERT ([PosKitID], [ProductCode], [PosKitDescription], [PosKitAltDescription], [PosKitStartDate], [PosKitEndDate], [PosKitDateDependent], [PosKitCost], [PosKitAllowInterchange], [PosKitIsActive], [PosKitCreated], [PosKitModified], [PosKitForeColor], [PosKitBackColor], [PosKitSortOrder])" & vbCrLf
            strMergeInsert += "    VALUES (s.[PosKitID], s.[ProductCode], s.[PosKitDescription], s.[PosKitAltDescription], s.[PosKitStartDate], s.[PosKitEndDate], s.[PosKitDateDependent], s.[PosKitCost], s.[PosKitAllowInterchange], s.[PosKitIsActive], s.[PosKitCreated], s.[PosKitModified], s.[PosKitForeColor], s.[PosKitBackColor], s.[PosKitSortOrder])" & vbCrLf
        End If

        ' Without partition fields, this deletes every PosKit row whose key is absent from
        ' #Source. With them, only rows whose fields equal like-named parameters, e.g.
        ' @ProductCode, are deleted; this method adds no parameters, so a caller using partitions
        ' has to supply them on the command.
        If blnDelete Then
            If Not astrPartitionFields Is Nothing AndAlso astrPartitionFields.Length > 0 Then
                strMergeDelete += "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", Array.ConvertAll(astrPartitionFields, Function(strField) "d." & DbPcsPosKit.EscapeSqlName(strField) & " = @" & strField)) & ")" & vbCrLf
            Else
                strMergeDelete += "WHEN NOT MATCHED BY SOURCE" & vbCrLf
            End If

            strMergeDelete += "    THEN DELETE" & vbCrLf
        End If

        ' Matched rows are updated only when the uploaded flag is 1, so clean records passed to
        ' Sync cause no update and are not counted. The unprefixed flag name resolves to #Source,
        ' the only side that has that column.
        If blnUpdate Then
            strMergeUpdate += "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbCrLf
            strMergeUpdate += "    THEN UPDATE SET d.[ProductCode] = s.[ProductCode], d.[PosKitDescription] = s.[PosKitDescription], d.[PosKitAltDescription] = s.[PosKitAltDescription], d.[PosKitStartDate] = s.[PosKitStartDate], d.[PosKitEndDate] = s.[PosKitEndDate], d.[PosKitDateDependent] = s.[PosKitDateDependent], d.[PosKitCost] = s.[PosKitCost], d.[PosKitAllowInterchange] = s.[PosKitAllowInterchange], d.[PosKitIsActive] = s.[PosKitIsActive], d.[PosKitCreated] = s.[PosKitCreated], d.[PosKitModified] = s.[PosKitModified], d.[PosKitForeColor] = s.[PosKitForeColor], d.[PosKitBackColor] = s.[PosKitBackColor], d.[PosKitSortOrder] = s.[PosKitSortOrder]" & vbCrLf
        End If

        ' The clauses are joined in the order insert, delete, update, and any clause that is not
        ' enabled is an empty string.
        Dim strMerge As String = strMergePrefix & strMergeInsert & strMergeDelete & strMergeUpdate & strMergeOutput

        Dim scMerge As New SqlCommand(strMerge, scConnection, stTransaction)
        scMerge.CommandTimeout = DbPcsPosKit.SQLTIMEOUT
        Return scMerge
    End Function

    ''' <summary>
    ''' Removes each PosKit row whose key appears in #Source, using the same NULL-aware key match as
    ''' the MERGE.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strDelete As String = "DELETE d" & vbCrLf &
        "FROM [PosKit] d" & vbCrLf &
        "INNER JOIN [#Source] s ON (((d.[PosKitID] IS NOT NULL AND s.[PosKitID] IS NOT NULL AND d.[PosKitID] = s.[PosKitID]) OR (d.[PosKitID] IS NULL AND s.[PosKitID] IS NULL)))"

        Dim scDelete As New SqlCommand(strDelete, scConnection, stTransaction)
        scDelete.CommandTimeout = DbPcsPosKit.SQLTIMEOUT
        Return scDelete
    End Function

    ''' <summary>
    ''' Wraps a name in brackets and doubles any closing bracket; for example, a]b becomes [a]]b].
    ''' </summary>
    Protected Shared Function EscapeSqlName(ByVal strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Filters on the literal 1, so no parameter is needed, and the rows come back unordered.
    ''' </summary>
    Public Shared Function LoadAllActive(ByVal scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosKit)
        Using scCommand = CreateSelect(New String() {"[PosKitIsActive] = 1"}, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

#Region "Async"

    ''' <summary>
    ''' Counts actions exactly as ProcessMerge does, awaiting the reader and each row read.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(ByVal atRecords As DbPcsPosKit(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        Dim intInserted = 0
        Dim intUpdated = 0
        Dim intDeleted = 0

        Using dr = Await scMerge.ExecuteReaderAsync()
            Try
                While Await dr.ReadAsync()
                    Select Case CStr(dr(0)).ToLowerInvariant()
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                End While
            Finally
                dr.Close()
            End Try
        End Using

        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Builds rows and mappings exactly as UploadMergeRecordsToTemp does; only the final write to
    ''' the server is awaited.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords As DbPcsPosKit(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Using dt As DataTable = CreateBulkMergeTable()
            Dim dr As DataRow
            For Each rec In atRecords
                dr = dt.NewRow()
                rec.SetRowMerge(dr)
                dt.Rows.Add(dr)
            Next

            Using scBulk As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                scBulk.DestinationTableName = "#Source"

                For Each col As DataColumn In dt.Columns
                    scBulk.ColumnMappings.Add(New SqlBulkCopyColumnMapping(col.ColumnName, col.ColumnName))
                Next

                Await scBulk.WriteToServerAsync(dt)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Uses the same SQL as CreateMergeSourceTempTable; the two must stay identical for the shared
    ''' upload and merge code to fit.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Dim strCreate As String = "CREATE TABLE [#Source] ([PosKitID] UNIQUEIDENTIFIER, [ProductCode] VARCHAR(MAX), [PosKitDescription] NVARCHAR(MAX), [PosKitAltDescription] NVARCHAR(MAX), [PosKitStartDate] DATETIME, [PosKitEndDate] DATETIME, [PosKitDateDependent] BIT, [PosKitCost] DECIMAL(29,9), [PosKitAllowInterchange] BIT, [PosKitIsActive] BIT, [PosKitCreated] DATETIME, [PosKitModified] DATETIME, [PosKitForeColor] VARCHAR(MAX), [PosKitBackColor] VARCHAR(MAX), [PosKitSortOrder] INT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] BIT NOT NULL)"

        Using scCommand As New SqlCommand(strCreate, scConnection, stTransaction)
            scCommand.CommandTimeout = DbPcsPosKit.SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Uses the same key-only layout as CreateDeleteSourceTempTable.
    ''' </summary>
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Dim strCreate As String = "CREATE TABLE [#Source] ([PosKitID] UNIQUEIDENTIFIER)"

        Using scCommand As New SqlCommand(strCreate, scConnection, stTransaction)
            scCommand.CommandTimeout = DbPcsPosKit.SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Async twin of DropSourceTempTable; the bulk methods in this region call the synchronous one
    ''' from their Finally blocks.
    ''' </summary>
    Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Dim strDrop As String = "DROP TABLE [#Source]"

        Using scCommand As New SqlCommand(strDrop, scConnection, stTransaction)
            scCommand.CommandTimeout = DbPcsPosKit.SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, boxed, for the caller to convert.
    ''' </summary>
    Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync()
    End Function

    ''' <summary>
    ''' Reads at most one row with the fixed-position constructor and returns Nothing when there is
    ''' none.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlCommand) As Task(Of DbPcsPosKit)
        Dim oInstance As DbPcsPosKit = Nothing

        Using drReader = Await scCommand.ExecuteReaderAsync()
            Try
                If Await drReader.ReadAsync() Then
                    oInstance = New DbPcsPosKit(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using

        Return oInstance
    End Function

    ''' <summary>
    ''' Builds one object per row in reader order, awaiting each read; the command must select
    ''' columns in CreateSelect's order.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlCommand) As Task(Of List(Of DbPcsPosKit))
        Dim lstRecords As New List(Of DbPcsPosKit)

        Using drReader = Await scCommand.ExecuteReaderAsync()
            Try
                While Await drReader.ReadAsync()
                    lstRecords.Add(New DbPcsPosKit(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using

        Return lstRecords
    End Function

    ''' <summary>
    ''' Counts every row and converts the awaited scalar to Integer.
    ''' </summary>
    Public Shared Async Function GetCountAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Using scCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CInt(Await LoadFromScalarAsync(scCommand))
        End Using
    End Function

    Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosKit))
        Using scCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Returns Nothing when no row has the key.
    ''' </summary>
    Public Shared Async Function LoadByIDAsync(ByVal gPosKitID As Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsPosKit)
        Using scCommand = CreateSelect(New String() {"[PosKitID] = @PosKitID"}, New SqlParameter() {CreateParam("@PosKitID", SqlDbType.UniqueIdentifier, gPosKitID)}, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Follows the same branches and flag handling as Save; the flags are cleared only after the
    ''' awaited command completes without error.
    ''' </summary>
    Public Async Function SaveAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        If m_blnIsNew Then
            Using scCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            Using scCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Function

    ''' <summary>
    ''' Skips unsaved records and leaves the flags unchanged after deleting.
    ''' </summary>
    Public Async Function DeleteAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        If Not m_blnIsNew Then
            Using scCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
            End Using
        End If
    End Function

    ''' <summary>
    ''' Uses the same new-or-dirty filter as the synchronous shared Save, and merges without the
    ''' delete branch.
    ''' </summary>
    Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of DbPcsPosKit), ByVal scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Dim lstDirty As New LinkedList(Of DbPcsPosKit)
        For Each rec In lstRecords
            If rec.m_blnIsNew OrElse rec.m_blnIsDirty Then
                lstDirty.AddLast(rec)
            End If
        Next
        Return Await BulkMergeAsync(lstDirty.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Has the same whole-table effect as Sync: rows whose keys are missing from the list are
    ''' deleted.
    ''' </summary>
    Public Shared Async Function SyncAsync(ByVal lstRecords As List(Of DbPcsPosKit), ByVal scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    Public Shared Async Function DeleteAsync(ByVal lstRecords As List(Of DbPcsPosKit), ByVal scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Follows the same create, upload, merge, drop order as BulkMerge, with the same rule about
    ''' when #Source is dropped and when flags are cleared.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(ByVal atRecords As DbPcsPosKit(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        Dim ts As Changes
        Dim err As Exception = Nothing

        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)
        Try
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)
            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                ts = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch exc As Exception
            err = exc
        Finally
            ' This drop runs synchronously, so it blocks the calling thread until the server
            ' replies.
            If err Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If Not err Is Nothing Then Throw err

        ' Reached only after the merge succeeded; every uploaded record is marked saved and clean.
        For Each rec In atRecords
            rec.m_blnIsNew = False
            rec.m_blnIsDirty = False
        Next
        Return ts
    End Function

    ''' <summary>
    ''' Works like BulkDelete, with the upload and the delete awaited; the drop in Finally runs
    ''' synchronously, and the returned number counts the table rows actually removed.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(ByVal atRecords As DbPcsPosKit(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Integer)
        Dim intAffected As Integer
        Dim err As Exception = Nothing

        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)
        Try
            Using dt = CreateBulkDeleteTable()
                For Each rec In atRecords
                    Dim dr = dt.NewRow()
                    rec.SetRowDelete(dr)
                    dt.Rows.Add(dr)
                Next

                Using scBulk As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    scBulk.DestinationTableName = "#Source"

                    For Each col As DataColumn In dt.Columns
                        scBulk.ColumnMappings.Add(New SqlBulkCopyColumnMapping(col.ColumnName, col.ColumnName))
                    Next

                    Await scBulk.WriteToServerAsync(dt)
                End Using
            End Using

            Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                intAffected = Await scDelete.ExecuteNonQueryAsync()
            End Using
        Catch exc As Exception
            err = exc
        Finally
            If err Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If Not err Is Nothing Then Throw err

        Return intAffected
    End Function


#End Region

End Class
