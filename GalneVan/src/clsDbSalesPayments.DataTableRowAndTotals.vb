' Holds a typed in-memory table of sale payments (sale id, payment id, amount) with its typed row
' and row-event argument classes, plus shared SQL helpers on the SalesPayments table. The helpers
' sum payment amounts for one sale or for every sale in a shift, compute the cash change given out
' in a shift, and delete a sale's payments. The totals come in paired overloads: one opens its own
' connection from the global connection string, the other runs on the caller's connection and
' transaction. The table's cached column fields are filled by InitClass for a new table, or by
' InitVars after cloning or deserialization, and the typed row properties read through them.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSalesPayments

#Region " Private Class Data "
  ''' <summary>
  ''' Typed table whose three columns are all non-nullable; the row type it creates is
  ''' clsDrSalesPayments, which the casts in Item and NewSalesPaymentsRow depend on.
  ''' </summary>
  Public Class clsDtSalesPayments
    Inherits TypedTableBase(Of clsDrSalesPayments)

    ''' <summary>
    ''' Cached column references used by the row properties; they stay Nothing until InitClass or
    ''' InitVars has run.
    ''' </summary>
    Private m_dcfldSaleID As DataColumn
    Private m_dcfldPaymentID As DataColumn
    Private m_dcfldPaymentAmount As DataColumn

#Region " Constructor "
    Public Delegate Sub SalesPaymentsRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtSalesPaymentsRowChangeEventArgs)

    Public Sub New()
      Me.TableName = "SalesPayments"
      ' BeginInit and EndInit bracket the column building in InitClass so the table is set up as
      ' one initialisation.
      Me.BeginInit()
      Me.InitClass()
      Me.EndInit()
    End Sub

    ''' <summary>
    ''' Copies settings from a table that belongs to a DataSet, since table.DataSet is dereferenced.
    ''' CaseSensitive, Locale and Namespace are only set when they differ from the DataSet's, so
    ''' matching values stay inherited. No columns are built and InitVars is not called here, so the
    ''' column fields stay Nothing.
    ''' </summary>
    Friend Sub New(ByVal table As DataTable)
      Me.TableName = table.TableName
      If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
        Me.CaseSensitive = table.CaseSensitive
      End If
      If table.Locale.ToString() <> table.DataSet.Locale.ToString() Then
        Me.Locale = table.Locale
      End If
      If (table.Namespace <> table.DataSet.Namespace) Then
        Me.Namespace = table.Namespace
      End If
      Me.Prefix = table.Prefix
      Me.MinimumCapacity = table.MinimumCapacity
    End Sub

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.New(info, context)
      ' Columns come back from the serialized data, so only the cached fields need rebinding by
      ' name.
      Me.InitVars()
    End Sub
#End Region

#Region " Property Access "
    Public ReadOnly Property fldSaleIDColumn() As DataColumn
      Get
        Return Me.m_dcfldSaleID
      End Get
    End Property

    Public ReadOnly Property fldPaymentIDColumn() As DataColumn
      Get
        Return Me.m_dcfldPaymentID
      End Get
    End Property

    Public ReadOnly Property fldPaymentAmountColumn() As DataColumn
      Get
        Return Me.m_dcfldPaymentAmount
      End Get
    End Property

    ''' <summary>
    ''' Counts every row in the Rows collection, including rows marked Deleted that have not yet
    ''' been accepted.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
      Get
        Return Me.Rows.Count
      End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrSalesPayments
      Get
        ' An index outside the Rows range throws from the collection itself.
        Return CType(Me.Rows(index), clsDrSalesPayments)
      End Get
    End Property
#End Region

#Region " Events "
    Public Event SalesPaymentsRowChanging As SalesPaymentsRowChangeEventHandler

    Public Event SalesPaymentsRowChanged As SalesPaymentsRowChangeEventHandler

    Public Event SalesPaymentsRowDeleting As SalesPaymentsRowChangeEventHandler

    Public Event SalesPaymentsRowDeleted As SalesPaymentsRowChangeEventHandler
#End Region

#Region " Row Access Methods "
    ''' <summary>
    ''' The row must come from NewSalesPaymentsRow on this table; ADO.NET rejects a row that belongs
    ''' to another table.
    ''' </summary>
    Public Overloads Sub AddSalesPaymentsRow(ByVal row As clsDrSalesPayments)
      Me.Rows.Add(row)
    End Sub

    Public Overloads Function AddSalesPaymentsRow(ByVal fldSaleID As Int64, ByVal fldPaymentID As Int64, ByVal fldPaymentAmount As Decimal) As clsDrSalesPayments
      Dim rowclsDrSalesPayments As clsDrSalesPayments = CType(Me.NewRow, clsDrSalesPayments)
      ' Values are assigned by position, so this order must match the column order in InitClass.
      ' For example, AddSalesPaymentsRow(12, 3, 4.50D) gives fldSaleID 12, fldPaymentID 3 and
      ' fldPaymentAmount 4.50.
      Dim columnValuesArray() As Object = New Object() {fldSaleID, fldPaymentID, fldPaymentAmount}
      rowclsDrSalesPayments.ItemArray = columnValuesArray
      Me.Rows.Add(rowclsDrSalesPayments)
      Return rowclsDrSalesPayments
    End Function
#End Region

#Region " Row Creation "
    Public Overrides Function Clone() As DataTable
      ' The base Clone copies the schema into an instance made by CreateInstance. InitVars then
      ' points the cached fields at the copy's columns; without it they would be Nothing.
      Dim cln As clsDtSalesPayments = CType(MyBase.Clone, clsDtSalesPayments)
      cln.InitVars()
      Return cln
    End Function

    Protected Overrides Function CreateInstance() As DataTable
      ' Called by the base class when it needs a new table of this type, as in Clone.
      Dim dtSalesPayments As New clsDtSalesPayments
      Return dtSalesPayments
    End Function

    ''' <summary>
    ''' Looks columns up by the shared field-name constants; a name with no matching column leaves
    ''' that field Nothing.
    ''' </summary>
    Friend Sub InitVars()
      Me.m_dcfldSaleID = Me.Columns(clsDbSalesPayments.FieldNamefldSaleID)
      Me.m_dcfldPaymentID = Me.Columns(clsDbSalesPayments.FieldNamefldPaymentID)
      Me.m_dcfldPaymentAmount = Me.Columns(clsDbSalesPayments.FieldNamefldPaymentAmount)
    End Sub

    Private Sub InitClass()
      ' Every column has AllowDBNull False and no default, so adding a row with any value left
      ' unset throws.
      Me.m_dcfldSaleID = New DataColumn(FieldNamefldSaleID, GetType(Int64), Nothing, System.Data.MappingType.Element)
      Me.m_dcfldSaleID.AllowDBNull = False
      Me.Columns.Add(Me.m_dcfldSaleID)
      Me.m_dcfldPaymentID = New DataColumn(FieldNamefldPaymentID, GetType(Int64), Nothing, System.Data.MappingType.Element)
      Me.m_dcfldPaymentID.AllowDBNull = False
      Me.Columns.Add(Me.m_dcfldPaymentID)
      Me.m_dcfldPaymentAmount = New DataColumn(FieldNamefldPaymentAmount, GetType(Decimal), Nothing, System.Data.MappingType.Element)
      Me.m_dcfldPaymentAmount.AllowDBNull = False
      Me.Columns.Add(Me.m_dcfldPaymentAmount)
    End Sub

    Public Function NewSalesPaymentsRow() As clsDrSalesPayments
      Return CType(Me.NewRow, clsDrSalesPayments)
    End Function

    Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
      ' DataTable.NewRow goes through this builder hook, so every row this table creates is a
      ' clsDrSalesPayments.
      Return New clsDrSalesPayments(builder)
    End Function

    Protected Overrides Function GetRowType() As System.Type
      Return GetType(clsDrSalesPayments)
    End Function
#End Region

#Region " Events "
    Protected Overrides Sub OnRowChanged(ByVal e As System.Data.DataRowChangeEventArgs)
      ' The base handler runs first. The typed event is raised only when it has subscribers;
      ' SalesPaymentsRowChangedEvent is the backing field VB creates for the event.
      MyBase.OnRowChanged(e)
      If (Not (Me.SalesPaymentsRowChangedEvent) Is Nothing) Then
        RaiseEvent SalesPaymentsRowChanged(Me, New clsDtSalesPaymentsRowChangeEventArgs(CType(e.Row, clsDrSalesPayments), e.Action))
      End If
    End Sub

    Protected Overrides Sub OnRowChanging(ByVal e As System.Data.DataRowChangeEventArgs)
      MyBase.OnRowChanging(e)
      If (Not (Me.SalesPaymentsRowChangingEvent) Is Nothing) Then
        RaiseEvent SalesPaymentsRowChanging(Me, New clsDtSalesPaymentsRowChangeEventArgs(CType(e.Row, clsDrSalesPayments), e.Action))
      End If
    End Sub

    Protected Overrides Sub OnRowDeleted(ByVal e As System.Data.DataRowChangeEventArgs)
      MyBase.OnRowDeleted(e)
      If (Not (Me.SalesPaymentsRowDeletedEvent) Is Nothing) Then
        RaiseEvent SalesPaymentsRowDeleted(Me, New clsDtSalesPaymentsRowChangeEventArgs(CType(e.Row, clsDrSalesPayments), e.Action))
      End If
    End Sub

    Protected Overrides Sub OnRowDeleting(ByVal e As System.Data.DataRowChangeEventArgs)
      ' Fires before the row is marked deleted, so handlers still see its values.
      MyBase.OnRowDeleting(e)
      If (Not (Me.SalesPaymentsRowDeletingEvent) Is Nothing) Then
        RaiseEvent SalesPaymentsRowDeleting(Me, New clsDtSalesPaymentsRowChangeEventArgs(CType(e.Row, clsDrSalesPayments), e.Action))

      End If
    End Sub

    Public Sub RemoveSalesPaymentsRow(ByVal row As clsDrSalesPayments)
      ' Rows.Remove deletes the row and accepts the change at once, so no pending delete stays
      ' recorded for it.
      Me.Rows.Remove(row)
    End Sub
#End Region

  End Class

  ''' <summary>
  ''' Typed row that reads and writes its values through the owning table's cached columns.
  ''' </summary>
  Public Class clsDrSalesPayments
    Inherits DataRow

    Private m_dtSalesPayments As clsDtSalesPayments

    Friend Sub New(ByVal rb As DataRowBuilder)
      MyBase.New(rb)
      ' The row is built inside its table, so Me.Table is already the typed table here; caching it
      ' avoids a cast on every property access.
      m_dtSalesPayments = CType(Me.Table, clsDtSalesPayments)
    End Sub

    Public Property fldSaleID() As Int64
      Get
        ' The column is non-nullable, so the cast has a value to convert; reading a row in Deleted
        ' state still throws.
        Return CType(Me(Me.m_dtSalesPayments.fldSaleIDColumn), Int64)
      End Get
      Set(Value As Int64)
        Me(Me.m_dtSalesPayments.fldSaleIDColumn) = Value
      End Set
    End Property

    Public Property fldPaymentID() As Int64
      Get
        Return CType(Me(Me.m_dtSalesPayments.fldPaymentIDColumn), Int64)
      End Get
      Set(Value As Int64)
        Me(Me.m_dtSalesPayments.fldPaymentIDColumn) = Value
      End Set
    End Property

    Public Property fldPaymentAmount() As Decimal
      Get
        Return CType(Me(Me.m_dtSalesPayments.fldPaymentAmountColumn), Decimal)
      End Get
      Set(Value As Decimal)
        Me(Me.m_dtSalesPayments.fldPaymentAmountColumn) = Value
      End Set
    End Property


  End Class

  ''' <summary>
  ''' Carries the typed row and the DataRowAction from the base change event to the typed events.
  ''' </summary>
  Public Class clsDtSalesPaymentsRowChangeEventArgs
    Inherits EventArgs

    Private eventRow As clsDrSalesPayments
    Private eventAction As DataRowAction

    Public Sub New(ByVal row As clsDrSalesPayments, ByVal action As DataRowAction)
      MyBase.New()

      Me.eventRow = row
      Me.eventAction = action
    End Sub

    Public ReadOnly Property Row() As clsDrSalesPayments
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

#Region " Public Methods "

  'GetPaymentTotal
  '===============
  Friend Shared Function GetPaymentTotal(ByVal lngSaleID As Int64, ByVal lngPaymentID As Int64) As Decimal

    ' The trace object spans the whole call and is disposed by Using whether the method returns or
    ' throws.
    Using tsLog As New modPerformance.TraceObject

      Dim trnTotal As Decimal
      Dim strSql As String
      Dim objTotal As Object

      Try
        ' SUM yields NULL when no rows match the sale and payment pair.
        strSql = "SELECT SUM([fldPaymentAmount]) FROM [SalesPayments] WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"

        Using scConnection As New System.Data.SqlClient.SqlConnection(modGlobals.g_strConnectionString)
          scConnection.Open()
          Using scSelect As New SqlCommand(strSql, scConnection)
            scSelect.Parameters.AddWithValue("@fldSaleID", lngSaleID)
            scSelect.Parameters.AddWithValue("@fldPaymentID", lngPaymentID)
            objTotal = scSelect.ExecuteScalar()
            ' ExecuteScalar gives DBNull for a NULL sum and Nothing when no row comes back; both
            ' leave the total at 0. For example, amounts 10.00 and 5.50 for sale 7 with payment 2
            ' return 15.50, and no matching rows return 0.
            If objTotal IsNot Nothing AndAlso TypeOf objTotal IsNot DBNull Then
              trnTotal = CType(objTotal, Decimal)
            End If
          End Using 'scSelect
          ' Using would also close the connection; this only makes it explicit before disposal.
          scConnection.Close()
        End Using 'scConnection

      Catch excError As Threading.ThreadAbortException

        'Do not report as error (this is internal .Net exception)
        tsLog.Exception(excError)
        ' Rethrown unchanged so it is not wrapped in an ApplicationException.
        Throw

      Catch excError As Exception

        'Report exception
        tsLog.Exception(excError)
        ' Wraps the error with the method and table name and keeps the original as InnerException.
        Throw New ApplicationException("clsDbSalesPayments.GetPaymentTotal: Error retrieving data from table ""SalesPayments"": " & excError.Message, excError)

      End Try

      Return trnTotal

    End Using 'TraceObject

  End Function 'GetPaymentTotal

  'GetPaymentTotal
  '===============
  Friend Shared Function GetPaymentTotal(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngSaleID As Int64, ByVal lngPaymentID As Int64) As Decimal

    Using tsLog As New modPerformance.TraceObject

      Dim trnTotal As Decimal
      Dim strSql As String
      Dim objTotal As Object

      Try

        strSql = "SELECT SUM([fldPaymentAmount]) FROM [SalesPayments] WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"
        ' The command is enlisted in the caller's transaction; the caller owns opening the
        ' connection and committing or rolling back. SqlClient requires this whenever the
        ' connection has a pending local transaction.
        Using scSelect As New SqlCommand(strSql, scConnection, stTransaction)
          scSelect.Parameters.AddWithValue("@fldSaleID", lngSaleID)
          scSelect.Parameters.AddWithValue("@fldPaymentID", lngPaymentID)
          objTotal = scSelect.ExecuteScalar()
          If objTotal IsNot Nothing AndAlso TypeOf objTotal IsNot DBNull Then
            trnTotal = CType(objTotal, Decimal)
          End If
        End Using 'scSelect

      Catch excError As Threading.ThreadAbortException

        'Do not report as error (this is internal .Net exception)
        tsLog.Exception(excError)
        Throw

      Catch excError As Exception

        'Report exception
        tsLog.Exception(excError)
        Throw New ApplicationException("clsDbSalesPayments.GetPaymentTotal: Error retrieving data from table ""SalesPayments"": " & excError.Message, excError)

      End Try

      Return trnTotal

    End Using 'TraceObject

  End Function 'GetPaymentTotal

  'GetPaymentTotalForShift
  '=======================
  Friend Shared Function GetPaymentTotalForShift(ByVal lngShiftID As Int64, ByVal lngPaymentID As Int64) As Decimal

    Using tsLog As New modPerformance.TraceObject

      Dim trnTotal As Decimal
      Dim strSql As String
      Dim objTotal As Object

      Try
        ' The join to Sales filters payments by shift. Unlike the change total, it does not filter
        ' on fldSaleComplete, so payments of incomplete sales in the shift are counted too.
        strSql = "SELECT SUM([fldPaymentAmount]) FROM [SalesPayments] sp INNER JOIN [Sales] s ON sp.fldSaleID = s.fldSaleID " &
                 "WHERE s.[fldSalesShiftID] = @fldSalesShiftID AND sp.[fldPaymentID] = @fldPaymentID"

        Using scConnection As New System.Data.SqlClient.SqlConnection(modGlobals.g_strConnectionString)
          scConnection.Open()
          Using scSelect As New SqlCommand(strSql, scConnection)
            scSelect.Parameters.AddWithValue("@fldSalesShiftID", lngShiftID)
            scSelect.Parameters.AddWithValue("@fldPaymentID", lngPaymentID)
            objTotal = scSelect.ExecuteScalar()
            If objTotal IsNot Nothing AndAlso TypeOf objTotal IsNot DBNull Then
              trnTotal = CType(objTotal, Decimal)
            End If
          End Using 'scSelect
          scConnection.Close()
        End Using 'scConnection

      Catch excError As Threading.ThreadAbortException

        'Do not report as error (this is internal .Net exception)
        tsLog.Exception(excError)
        Throw

      Catch excError As Exception

        'Report exception
        tsLog.Exception(excError)
        Throw New ApplicationException("clsDbSalesPayments.GetPaymentTotalForShift: Error retrieving data from table ""SalesPayments"": " & excError.Message, excError)

      End Try

      Return trnTotal

    End Using 'TraceObject

  End Function 'GetPaymentTotalForShift

  'GetPaymentTotalForShift
  '=======================
  Friend Shared Function GetPaymentTotalForShift(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngShiftID As Int64, ByVal lngPaymentID As Int64) As Decimal

    Using tsLog As New modPerformance.TraceObject

      Dim trnTotal As Decimal
      Dim strSql As String
      Dim objTotal As Object

      Try

        strSql = "SELECT SUM([fldPaymentAmount]) FROM [SalesPayments] sp INNER JOIN [Sales] s ON sp.fldSaleID = s.fldSaleID " &
                 "WHERE s.[fldSalesShiftID] = @fldSalesShiftID AND sp.[fldPaymentID] = @fldPaymentID"

        ' Same query as the connection-owning overload, but run inside the caller's transaction.
        Using scSelect As New SqlCommand(strSql, scConnection, stTransaction)
          scSelect.Parameters.AddWithValue("@fldSalesShiftID", lngShiftID)
          scSelect.Parameters.AddWithValue("@fldPaymentID", lngPaymentID)
          objTotal = scSelect.ExecuteScalar()
          If objTotal IsNot Nothing AndAlso TypeOf objTotal IsNot DBNull Then
            trnTotal = CType(objTotal, Decimal)
          End If
        End Using 'scSelect

      Catch excError As Threading.ThreadAbortException

        'Do not report as error (this is internal .Net exception)
        tsLog.Exception(excError)
        Throw

      Catch excError As Exception

        'Report exception
        tsLog.Exception(excError)
        Throw New ApplicationException("clsDbSalesPayments.GetPaymentTotalForShift: Error retrieving data from table ""SalesPayments"": " & excError.Message, excError)

      End Try

      Return trnTotal

    End Using 'TraceObject

  End Function 'GetPaymentTotalForShift

  ' GetChangeTotalForShift
  '=======================
  Friend Shared Function GetChangeTotalForShift(ByVal lngShiftID As Int64, ByVal lngCashPaymentID As Int64) As Decimal

    ' Opens its own connection and transaction around the overload below. Logging and wrapping of
    ' errors happen only there.
    Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
      scConnection.Open()

      Using stTransaction As SqlTransaction = scConnection.BeginTransaction
        ' Assigning to the function name sets the return value.
        GetChangeTotalForShift = GetChangeTotalForShift(scConnection, stTransaction, lngShiftID, lngCashPaymentID)

        ' If the call above throws, Commit is skipped and disposing the transaction rolls it back.
        stTransaction.Commit()
      End Using 'stTransaction

      scConnection.Close()
    End Using 'scConnection

  End Function 'GetChangeTotalForShift

  ' GetChangeTotalForShift
  '=======================
  Friend Shared Function GetChangeTotalForShift(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngShiftID As Int64, ByVal lngCashPaymentID As Int64) As Decimal

    Using tsLog As New modPerformance.TraceObject

      Dim trnTotal As Decimal
      Dim strSql As String
      Dim dtSales As DataTable
      Dim rowSale As DataRow

      Try

        ' Returns one row per payment of the given payment type on a completed sale in the shift,
        ' paired with its PosPaymentsTransaction amount for the same sale and payment id. A
        ' payment with several matching transaction rows appears once per match.
        strSql =
          "SELECT sp.[fldPaymentAmount], ppt.[TransactionAmount] " &
          "FROM [SalesPayments] sp INNER JOIN [Sales] s ON s.[fldSaleID] = sp.[fldSaleID] INNER JOIN [PosPaymentsTransaction] ppt ON ppt.[TransactionSaleID] = sp.[fldSaleID] AND ppt.[TransactionPaymentID] = sp.[fldPaymentID] " &
          "WHERE s.[fldSaleComplete] = 1 AND ppt.[TransactionPaymentID] = @fldCashPaymentID AND s.[fldSalesShiftID] = @fldSalesShiftID;"

        Using scCmd As New SqlCommand(strSql, scConnection, stTransaction)
          scCmd.Parameters.AddWithValue("@fldSalesShiftID", lngShiftID)
          scCmd.Parameters.AddWithValue("@fldCashPaymentID", lngCashPaymentID)

          Using scAdapter As New SqlDataAdapter(scCmd)
            dtSales = New DataTable
            scAdapter.Fill(dtSales)
          End Using
        End Using

        ' An empty result leaves the total at 0.
        For Each rowSale In dtSales.Rows
          ' Column 0 is the tendered amount and column 1 the transaction amount, following the
          ' SELECT order. Each row adds the tendered amount minus the transaction amount as
          ' rounded by RoundMoneyToFiveCents. For example, if the helper returns 17.35, a 20.00
          ' payment adds 2.65. A NULL in either column fails the cast and ends up in the catch
          ' below.
          trnTotal = trnTotal + (CType(rowSale(0), Decimal) - modHelpers.RoundMoneyToFiveCents(CType(rowSale(1), Decimal)))
        Next

      Catch excError As Threading.ThreadAbortException

        'Do not report as error (this is internal .Net exception)
        tsLog.Exception(excError)
        Throw

      Catch excError As Exception

        'Report exception
        tsLog.Exception(excError)
        ' Unlike the other helpers, this message names no table because the query spans three.
        Throw New ApplicationException("clsDbSalesPayments.GetChangeTotalForShift: Error retrieving data from table: " & excError.Message, excError)

      End Try

      Return trnTotal

    End Using

  End Function 'GetChangeTotalForShift

  'Delete
  Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldSaleID As Int64)

    Using tsLog As New modPerformance.TraceObject

      Dim strSql As String

      Try
        ' Removes every payment row of the sale; a sale with no payments deletes nothing and
        ' raises no error.
        strSql = "DELETE FROM [SalesPayments] WHERE [fldSaleID] = @fldSaleID"

        ' Runs inside the caller's transaction, so the delete only persists if the caller commits.
        Using scCmd As New SqlCommand(strSql, scConnection, stTransaction)
          scCmd.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
          ' The affected-row count is not checked.
          scCmd.ExecuteNonQuery()
        End Using 'scCmd

      Catch excError As Threading.ThreadAbortException

        'Do not report as error (this is internal .Net exception)
        tsLog.Exception(excError)
        Throw

      Catch excError As Exception

        'Report exception
        tsLog.Exception(excError)
        Throw New ApplicationException("clsDbSalesPayments.Delete: Error deleting data from table ""SalesPayments"": " & excError.Message, excError)

      End Try

    End Using 'TraceObject

  End Sub 'Delete
#End Region

End Class 'clsDbSalesPayments
