' Defines a strongly typed DataTable and DataRow pair for the Payments table, and a helper that
' loads payment IDs and descriptions into a dictionary for combo boxes. clsDtPayments builds its
' five columns from the FieldName constants and keeps DataColumn fields for them. Each
' clsDrPayments reads and writes its values through those cached columns. Row change events from
' the base DataTable are raised again with typed arguments. GetPaymentsDictionary runs its own
' query with the caller's connection and transaction and does not use the typed table.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPayments
#Region " Field Names "
#End Region
#Region " Partial Class Methods "
    ''' <summary>
    ''' Typed table whose schema is fixed by InitClass; the cached column fields must be rebound
    ''' with InitVars whenever the columns are recreated by cloning or deserialising.
    ''' </summary>
    Public Class clsDtPayments
        Inherits TypedTableBase(Of clsDrPayments)
#Region " Column Fields "
        Private m_dcfldPaymentID As DataColumn
        Private m_dcfldPaymentDescription As DataColumn
        Private m_dcfldPaymentActive As DataColumn
        Private m_dcfldPaymentProcess As DataColumn
        Private m_dcfldPaymentIncludeInTakings As DataColumn
#End Region
#Region " Events "
        Public Event PaymentsRowChanging As PaymentsRowChangeEventHandler
        Public Event PaymentsRowChanged As PaymentsRowChangeEventHandler
        Public Event PaymentsRowDeleting As PaymentsRowChangeEventHandler
        Public Event PaymentsRowDeleted As PaymentsRowChangeEventHandler

        Public Delegate Sub PaymentsRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPaymentsRowChangeEventArgs)
#End Region
#Region " Constructors "
        ''' <summary>
        ''' Builds the schema inside BeginInit/EndInit, so the table is in its initialising state
        ''' while the five columns are added.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "Payments"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies only table-level settings, not columns, and the columns must be added before
        ''' InitVars is useful. The table must belong to a DataSet, because its DataSet is read to
        ''' decide which settings differ and need copying.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New()
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' The base constructor restores the columns from the serialised data, so InitVars only
        ''' binds the cached fields to them by name.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub
#End Region
#Region " Column Properties "
        Public ReadOnly Property fldPaymentIDColumn() As DataColumn
            Get
                Return Me.m_dcfldPaymentID
            End Get
        End Property

        Public ReadOnly Property fldPaymentDescriptionColumn() As DataColumn
            Get
                Return Me.m_dcfldPaymentDescription
            End Get
        End Property

        Public ReadOnly Property fldPaymentActiveColumn() As DataColumn
            Get
                Return Me.m_dcfldPaymentActive
            End Get
        End Property

        Public ReadOnly Property fldPaymentProcessColumn() As DataColumn
            Get
                Return Me.m_dcfldPaymentProcess
            End Get
        End Property

        Public ReadOnly Property fldPaymentIncludeInTakingsColumn() As DataColumn
            Get
                Return Me.m_dcfldPaymentIncludeInTakings
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Casts the untyped row at that position; an index outside 0 to Count - 1 throws from Rows
        ''' before any cast.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrPayments
            Get
                Return CType(Me.Rows(index), clsDrPayments)
            End Get
        End Property
#End Region
#Region " Row Methods "
        Public Sub AddPaymentsRow(ByVal row As clsDrPayments)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' The values are assigned by position, so the array order must match the order in which
        ''' InitClass adds the columns. For example, (3, "Card", True, Nothing, True) puts 3 in
        ''' fldPaymentID and leaves fldPaymentProcess null. This is the only column that allows
        ''' DBNull.
        ''' </summary>
        Public Function AddPaymentsRow(ByVal fldPaymentID As Long, ByVal fldPaymentDescription As String, ByVal fldPaymentActive As Boolean, ByVal fldPaymentProcess As String, ByVal fldPaymentIncludeInTakings As Boolean) As clsDrPayments
            Dim rowPayments As clsDrPayments = CType(Me.NewRow, clsDrPayments)
            Dim columnValuesArray() As Object = New Object() {fldPaymentID, fldPaymentDescription, fldPaymentActive, fldPaymentProcess, fldPaymentIncludeInTakings}
            rowPayments.ItemArray = columnValuesArray
            Me.Rows.Add(rowPayments)
            Return rowPayments
        End Function

        ''' <summary>
        ''' Creates a detached row that still has to be passed to AddPaymentsRow; it is typed
        ''' because NewRowFromBuilder is overridden.
        ''' </summary>
        Public Function NewPaymentsRow() As clsDrPayments
            Return CType(Me.NewRow, clsDrPayments)
        End Function

        Public Sub RemovePaymentsRow(ByVal row As clsDrPayments)
            Me.Rows.Remove(row)
        End Sub
#End Region
#Region " Overridden DataTable Methods "
        Public Overrides Function Clone() As DataTable
            ' The clone's column fields are rebound by name so that they refer to the clone's own
            ' columns.
            Clone = CType(MyBase.Clone(), clsDtPayments)
            CType(Clone, clsDtPayments).InitVars()
        End Function
        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtPayments
        End Function

        ''' <summary>
        ''' Makes NewRow and data loading produce clsDrPayments, which every CType to clsDrPayments
        ''' in this class depends on.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrPayments(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrPayments)
        End Function

        ''' <summary>
        ''' The base handler runs first, so the standard DataTable event fires before the typed
        ''' event for the same change.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent PaymentsRowChanged(Me, New clsDtPaymentsRowChangeEventArgs(CType(e.Row, clsDrPayments), e.Action))
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent PaymentsRowChanging(Me, New clsDtPaymentsRowChangeEventArgs(CType(e.Row, clsDrPayments), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent PaymentsRowDeleted(Me, New clsDtPaymentsRowChangeEventArgs(CType(e.Row, clsDrPayments), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent PaymentsRowDeleting(Me, New clsDtPaymentsRowChangeEventArgs(CType(e.Row, clsDrPayments), e.Action))
        End Sub
#End Region
#Region " Initialisation "
        ''' <summary>
        ''' Looks each column up by name; a name missing from Columns leaves its field as Nothing,
        ''' and any typed accessor using that field then fails.
        ''' </summary>
        Friend Sub InitVars()
            Me.m_dcfldPaymentID = MyBase.Columns(FieldNamefldPaymentID)
            Me.m_dcfldPaymentDescription = MyBase.Columns(FieldNamefldPaymentDescription)
            Me.m_dcfldPaymentActive = MyBase.Columns(FieldNamefldPaymentActive)
            Me.m_dcfldPaymentProcess = MyBase.Columns(FieldNamefldPaymentProcess)
            Me.m_dcfldPaymentIncludeInTakings = MyBase.Columns(FieldNamefldPaymentIncludeInTakings)
        End Sub

        ''' <summary>
        ''' fldPaymentProcess is the only column that accepts DBNull; a row missing any other value
        ''' is refused when it is added.
        ''' </summary>
        Private Sub InitClass()
            Me.m_dcfldPaymentID = New DataColumn(FieldNamefldPaymentID, GetType(Long), Nothing, MappingType.Element)
            Me.m_dcfldPaymentID.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcfldPaymentID)
            Me.m_dcfldPaymentDescription = New DataColumn(FieldNamefldPaymentDescription, GetType(String), Nothing, MappingType.Element)
            Me.m_dcfldPaymentDescription.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcfldPaymentDescription)
            Me.m_dcfldPaymentActive = New DataColumn(FieldNamefldPaymentActive, GetType(Boolean), Nothing, MappingType.Element)
            Me.m_dcfldPaymentActive.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcfldPaymentActive)
            Me.m_dcfldPaymentProcess = New DataColumn(FieldNamefldPaymentProcess, GetType(String), Nothing, MappingType.Element)
            Me.m_dcfldPaymentProcess.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldPaymentProcess)
            Me.m_dcfldPaymentIncludeInTakings = New DataColumn(FieldNamefldPaymentIncludeInTakings, GetType(Boolean), Nothing, MappingType.Element)
            Me.m_dcfldPaymentIncludeInTakings.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcfldPaymentIncludeInTakings)
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' Typed row whose properties go through the column fields cached by its owning clsDtPayments.
    ''' </summary>
    Public Class clsDrPayments
        Inherits DataRow

        Private m_dtPayments As clsDtPayments

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            ' The table is fixed when the row is built, so every property uses this table's cached
            ' columns.
            Me.m_dtPayments = CType(Me.Table, clsDtPayments)
        End Sub

        Public Property fldPaymentID() As Long
            Get
                ' Reads of non-nullable columns cast directly; a DBNull value here would throw
                ' InvalidCastException from the cast.
                Return CType(Me(Me.m_dtPayments.fldPaymentIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtPayments.fldPaymentIDColumn) = value
            End Set
        End Property

        Public Property fldPaymentDescription() As String
            Get
                Return CType(Me(Me.m_dtPayments.fldPaymentDescriptionColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtPayments.fldPaymentDescriptionColumn) = value
            End Set
        End Property

        Public Property fldPaymentActive() As Boolean
            Get
                Return CType(Me(Me.m_dtPayments.fldPaymentActiveColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtPayments.fldPaymentActiveColumn) = value
            End Set
        End Property

        Public Property fldPaymentProcess() As String
            Get
                ' Only this column can hold DBNull, so the failed cast is turned into a
                ' StrongTypingException with the original exception as its inner exception.
                ' Callers should test IsfldPaymentProcessNull before reading.
                Try
                    Return CType(Me(Me.m_dtPayments.fldPaymentProcessColumn), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'fldPaymentProcess' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtPayments.fldPaymentProcessColumn) = value
            End Set
        End Property

        Public Function IsfldPaymentProcessNull() As Boolean
            Return Me.IsNull(Me.m_dtPayments.fldPaymentProcessColumn)
        End Function

        ''' <summary>
        ''' Setting the property to Nothing is not the same as this call; it stores DBNull
        ''' explicitly.
        ''' </summary>
        Public Sub SetfldPaymentProcessNull()
            Me(Me.m_dtPayments.fldPaymentProcessColumn) = System.Convert.DBNull
        End Sub

        Public Property fldPaymentIncludeInTakings() As Boolean
            Get
                Return CType(Me(Me.m_dtPayments.fldPaymentIncludeInTakingsColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtPayments.fldPaymentIncludeInTakingsColumn) = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Carries the typed row and the DataRowAction of the change for the four typed row events.
    ''' </summary>
    Public Class clsDtPaymentsRowChangeEventArgs
        Inherits EventArgs

        Private eventRow As clsDrPayments
        Private eventAction As DataRowAction

        Public Sub New(ByVal row As clsDrPayments, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrPayments
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
#End Region
#Region " Get Dictionary for Cmb "
    ''' <summary>
    ''' Returns ID-to-description pairs for a combo box. With the default True every row is
    ''' returned. False keeps only rows whose fldPaymentActive is 1.
    ''' </summary>
    Friend Shared Function GetPaymentsDictionary(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, Optional ByVal blnIncludeInactive As Boolean = True) As Dictionary(Of Long, String)
        Using TraceObject As New TraceObject()
            GetPaymentsDictionary = New Dictionary(Of Long, String)
            Try
                Dim strSQL As String
                If blnIncludeInactive Then
                    strSQL = "SELECT [fldPaymentID], [fldPaymentDescription] FROM [Payments]"
                Else
                    strSQL = "SELECT [fldPaymentID], [fldPaymentDescription] FROM [Payments] WHERE [fldPaymentActive] = 1"
                End If
                ' Fills a plain DataTable, so column values are read by name through the FieldName
                ' constants rather than through the typed row.
                Using dtTable As New DataTable("Payments")
                    ' The command joins the caller's transaction; the caller keeps ownership of
                    ' the connection and transaction, and only the command, adapter and table are
                    ' disposed here.
                    Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                            sdaAdapter.Fill(dtTable)
                        End Using
                    End Using
                    For Each drRow As DataRow In dtTable.Rows
                        ' A duplicate ID makes Add throw ArgumentException, and a DBNull
                        ' description makes the cast throw. The handler below reports both as
                        ' ApplicationException.
                        GetPaymentsDictionary.Add(CType(drRow(FieldNamefldPaymentID), Long), CType(drRow(FieldNamefldPaymentDescription), String))
                    Next
                End Using
            Catch expError As System.Threading.ThreadAbortException
                TraceObject.Exception(expError)
                Throw
            Catch expError As Exception
                TraceObject.Exception(expError)
                ' Any other failure is traced and wrapped with the method name and table in the
                ' message, keeping the original as the inner exception.
                Throw New System.ApplicationException("clsDbPayments.GetPaymentsDictionary: Error retrieving data from table ""Payments"": " & expError.Message, expError)
            End Try
        End Using
    End Function
#End Region
End Class
