' Reads sales from the Sales table and defines a typed DataTable for its rows.
' GetCompleteSaleListReverseOrder opens its own connection and fills an untyped DataTable with
' finished, unheld sales, newest first. It logs any failure to a performance trace and wraps it
' before rethrowing. GetSaleIDsForTables and the two-argument IsSaleAvailable and
' QuerySaleExistsAndIsNotComplete run against an open connection the caller supplies; the
' one-argument overloads open and close a connection for a single check. The nested clsDtSales
' builds its 26 columns in a fixed order, which AddSalesRow's positional value array must follow,
' and it re-binds its per-column fields by name whenever the columns come from cloning or
' deserialization.
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Linq.Expressions

Partial Public NotInheritable Class clsDbSales

    ''' <summary>
    ''' Returns every sale that is complete and not on hold, latest sale time first, as a plain
    ''' DataTable named Sales holding only the 18 selected columns. It is not a clsDtSales, so its
    ''' rows are not typed, and no matching sales gives an empty table rather than Nothing.
    ''' </summary>
    Friend Shared Function GetCompleteSaleListReverseOrder() As DataTable
        ' The trace object is disposed when the method ends, whether it returns or throws, and is
        ' told about any exception before it propagates.
        Using objPerformance As New modPerformance.TraceObject()
            Dim result As DataTable
            Try
                ' The filter uses literal 0 and 1, so the command needs no parameters. The
                ' bracketed names, including the spellings fldDiscountResonID and fldSaledHold,
                ' must match the table's column names exactly.
                Const strSQL As String = "SELECT " &
                                         "[fldSaleID], " &
                                         "[fldSaleDateTime], " &
                                         "[fldCustomerID], " &
                                         "[fldSaleMoneyReceived], " &
                                         "[fldSaleDiscount], " &
                                         "[fldDiscountTypeID], " &
                                         "[fldDiscountResonID], " &
                                         "[fldSaleMarkDown], " &
                                         "[fldSaleInvoiceNumber], " &
                                         "[fldSaleComputerName], " &
                                         "[fldSaledHold], " &
                                         "[fldSaleHoldComment], " &
                                         "[fldSaleGrandTotalEx], " &
                                         "[fldSalesShiftID], " &
                                         "[fldOperatorCode], " &
                                         "[fldSalePostcode], " &
                                         "[fldSaleComplete], " &
                                         "[fldSaleTaxTotal] " &
                                         "FROM [Sales] WHERE [fldSaledHold] = 0 AND [fldSaleComplete] = 1 ORDER BY [fldSaleDateTime] DESC"

                Using objDbConnection As New SqlConnection(g_strConnectionString)
                    objDbConnection.Open()

                    Using objDbCommand As New SqlCommand(strSQL, objDbConnection)
                        Using objDbDataAdapter As New SqlDataAdapter(objDbCommand)
                            ' The table is created just before Fill, so result is only assigned
                            ' once the query has run. Because the table starts with no columns,
                            ' Fill adds them from the reader's schema.
                            result = New DataTable("Sales")
                            objDbDataAdapter.Fill(result)
                        End Using
                    End Using

                    objDbConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown unchanged, so callers still see the abort
                ' type rather than a wrapped ApplicationException.
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                ' Any other failure, including connection or SQL errors, becomes an
                ' ApplicationException whose message starts with the method name. The original is
                ' kept as the inner exception, so callers that catch the original type will not
                ' see it at this level.
                Throw New ApplicationException("clsDbSales.GetCompleteSaleListReverseOrder: " &
                                               "Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            ' Reached only when the Try body finished, so result is always assigned here.
            Return result
        End Using
    End Function

    ''' <summary>
    ''' Maps each TableID that has an open sale to that sale's ID, using the caller's connection,
    ''' which must already be open and is left open. Sales that are complete or have no TableID are
    ''' excluded, so an empty map means no table has an open sale.
    ''' </summary>
    Friend Shared Function GetSaleIDsForTables(scConnection As SqlConnection) As Dictionary(Of Guid, Long)
        Dim result = New Dictionary(Of Guid, Long)
        ' Newest first matters, because when a table has several open sales the first row read
        ' wins. Example: open sales 41 at 10:00 and 42 at 11:00 on the same table give that table
        ' the value 42.
        Const strSQL As String = "SELECT [TableID], [fldSaleID] FROM [Sales] WHERE [fldSaleComplete] = 0 AND " &
                                 "[TableID] IS NOT NULL ORDER BY [fldSaleDateTime] DESC"

        Using scSale As New SqlCommand(strSQL, scConnection)
            Using drSale As SqlDataReader = scSale.ExecuteReader
                Try
                    Do While drSale.Read()
                        ' Later, older rows for a TableID already in the map are skipped instead
                        ' of letting Dictionary.Add throw on the duplicate key.
                        If Not result.ContainsKey(CType(drSale(0), Guid)) Then
                            result.Add(CType(drSale(0), Guid), CType(drSale(1), Long))
                        End If
                    Loop
                Finally
                    ' Closing in Finally releases the reader even if a cast fails mid-loop, which
                    ' frees the caller's connection for its next command.
                    drSale.Close()
                End Try
            End Using
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Opens a short-lived connection for one availability check. When a connection is already
    ''' open, the two-argument overload avoids opening a second one.
    ''' </summary>
    Friend Shared Function IsSaleAvailable(lngSaleID As Long) As Boolean
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            Dim blnExists = IsSaleAvailable(scConnection, lngSaleID)
            scConnection.Close()
            Return blnExists
        End Using
    End Function

    ''' <summary>
    ''' A sale counts as available only when it exists, is not complete and is not in tender. This
    ''' adds the in-tender test to QuerySaleExistsAndIsNotComplete. The connection must be open and
    ''' is left open.
    ''' </summary>
    Friend Shared Function IsSaleAvailable(scConnection As SqlConnection, lngSaleID As Long) As Boolean
        Const strSQL As String = "SELECT COUNT(*) FROM [Sales] WHERE [fldSaleComplete] = 0 AND " &
                                 "[fldSaleInTender] = 0 AND [fldSaleID] = @SaleID"

        Using scSale As New SqlCommand(strSQL, scConnection)
            ' The ID goes in as a BigInt parameter matching the Long argument, not as text
            ' concatenated into the SQL.
            scSale.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = lngSaleID
            Using drSale As SqlDataReader = scSale.ExecuteReader()
                Try
                    If drSale.Read() Then
                        ' COUNT(*) returns one row even when nothing matches, so the count decides
                        ' the result: 0 gives False, and 1 or more gives True. The comparison is
                        ' late bound on the boxed value.
                        Return (drSale(0) > 0)
                    Else
                        Return False
                    End If
                Finally
                    drSale.Close()
                End Try
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Opens a short-lived connection for one check. When a connection is already open, the
    ''' two-argument overload reuses it.
    ''' </summary>
    Friend Shared Function QuerySaleExistsAndIsNotComplete(lngSaleID As Long) As Boolean
        Using connDatabase = New SqlConnection(g_strConnectionString)
            connDatabase.Open()
            Dim blnExists = QuerySaleExistsAndIsNotComplete(connDatabase, lngSaleID)
            connDatabase.Close()
            Return blnExists
        End Using
    End Function

    ''' <summary>
    ''' True when a sale with this ID exists and is not complete, whether or not it is in tender. A
    ''' missing ID and a complete sale both give False, so the result cannot tell those two cases
    ''' apart. The connection must be open and is left open.
    ''' </summary>
    Friend Shared Function QuerySaleExistsAndIsNotComplete(scConnection As SqlConnection, lngSaleID As Long) As Boolean
        Const strSQL As String = "SELECT COUNT(*) FROM [Sales] WHERE [fldSaleComplete] = 0 AND [fldSaleID] = @SaleID"

        Using scSale As New SqlCommand(strSQL, scConnection)
            scSale.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = lngSaleID

            Using drSale As SqlDataReader = scSale.ExecuteReader
                Try
                    If drSale.Read() Then
                        ' As in IsSaleAvailable, COUNT(*) yields one row, so a zero count is what
                        ' makes the result False.
                        Return drSale(0) > 0
                    Else
                        Return False
                    End If
                Finally
                    drSale.Close()
                End Try
            End Using
        End Using
    End Function

    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Serializable()>
    Partial Public Class clsDtSales
        Inherits Global.System.Data.TypedTableBase(Of clsDrSales)

        ''' <summary>
        ''' Each field holds the DataColumn for one table column. InitClass creates and adds them
        ''' for a new table, and InitVars re-reads them by name for cloned or deserialized tables,
        ''' so both methods must be changed together when a column is added.
        ''' </summary>
        Private m_dcfldSaleID As Global.System.Data.DataColumn

        Private m_dcfldSaleDateTime As Global.System.Data.DataColumn

        Private m_dcfldOperatorCode As Global.System.Data.DataColumn

        Private m_dcfldCustomerID As Global.System.Data.DataColumn

        Private m_dcfldSaleMoneyReceived As Global.System.Data.DataColumn

        Private m_dcfldDiscountResonID As Global.System.Data.DataColumn

        Private m_dcfldDiscountTypeID As Global.System.Data.DataColumn

        Private m_dcfldSaleDiscount As Global.System.Data.DataColumn

        Private m_dcfldSaleInvoiceNumber As Global.System.Data.DataColumn

        Private m_dcfldSaleMarkDown As Global.System.Data.DataColumn

        Private m_dcfldSaleComputerName As Global.System.Data.DataColumn

        Private m_dcfldSalesShiftID As Global.System.Data.DataColumn

        Private m_dcfldSaleGrandTotalEx As Global.System.Data.DataColumn

        Private m_dcfldSaleHoldComment As Global.System.Data.DataColumn

        Private m_dcfldSaledHold As Global.System.Data.DataColumn

        Private m_dcfldSalePostcode As Global.System.Data.DataColumn

        Private m_dcfldSaleComplete As Global.System.Data.DataColumn

        Private m_dcfldSaleInTender As Global.System.Data.DataColumn

        Private m_dcfldSaleTaxTotal As Global.System.Data.DataColumn

        Private m_dcfldSaleExported As Global.System.Data.DataColumn

        Private m_dcSaleNotes As Global.System.Data.DataColumn

        Private m_dcSaleInTenderTimestampUtc As Global.System.Data.DataColumn

        Private m_dcTableID As Global.System.Data.DataColumn

        Private m_dcLoyaltyCardID As Global.System.Data.DataColumn

        Private m_dcLastExportError As Global.System.Data.DataColumn

        Private m_dcSmsOrderID As Global.System.Data.DataColumn

        ''' <summary>
        ''' The table name Sales is set first, then BeginInit and EndInit bracket InitClass so that
        ''' the columns are added as one initialization step.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "Sales"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies table-level settings from another table without creating columns or calling
        ''' InitVars, so the column fields stay Nothing after this constructor. The source table
        ''' must belong to a DataSet because that DataSet's settings are read.
        ''' </summary>
        Friend Sub New(table As Global.System.Data.DataTable)
            MyBase.New()
            Me.TableName = table.TableName

            ' CaseSensitive, Locale and Namespace are copied only where the source differs from
            ' its DataSet; otherwise this table keeps its own defaults.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If

            ' Locales are compared by name, so two CultureInfo objects for the same culture count
            ' as equal and nothing is copied.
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
        ''' The base constructor restores the columns from the serialized data, after which InitVars
        ''' binds the fields to those columns by name.
        ''' </summary>
        Protected Sub New(info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        ''' <summary>
        ''' Each column property returns the field set by InitClass or InitVars, letting typed rows
        ''' and callers reach a column without a name lookup. The value is Nothing when that column
        ''' was never bound.
        ''' </summary>
        Public ReadOnly Property fldSaleIDColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleID
            End Get
        End Property

        Public ReadOnly Property fldSaleDateTimeColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleDateTime
            End Get
        End Property

        Public ReadOnly Property fldOperatorCodeColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldOperatorCode
            End Get
        End Property

        Public ReadOnly Property fldCustomerIDColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldCustomerID
            End Get
        End Property

        Public ReadOnly Property fldSaleMoneyReceivedColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleMoneyReceived
            End Get
        End Property

        Public ReadOnly Property fldDiscountResonIDColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldDiscountResonID
            End Get
        End Property

        Public ReadOnly Property fldDiscountTypeIDColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldDiscountTypeID
            End Get
        End Property

        Public ReadOnly Property fldSaleDiscountColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleDiscount
            End Get
        End Property

        Public ReadOnly Property fldSaleInvoiceNumberColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleInvoiceNumber
            End Get
        End Property

        Public ReadOnly Property fldSaleMarkDownColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleMarkDown
            End Get
        End Property

        Public ReadOnly Property fldSaleComputerNameColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleComputerName
            End Get
        End Property

        Public ReadOnly Property fldSalesShiftIDColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldSalesShiftID
            End Get
        End Property

        Public ReadOnly Property fldSaleGrandTotalExColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleGrandTotalEx
            End Get
        End Property

        Public ReadOnly Property fldSaleHoldCommentColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleHoldComment
            End Get
        End Property

        Public ReadOnly Property fldSaledHoldColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldSaledHold
            End Get
        End Property

        Public ReadOnly Property fldSalePostcodeColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldSalePostcode
            End Get
        End Property

        Public ReadOnly Property fldSaleCompleteColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleComplete
            End Get
        End Property

        Public ReadOnly Property fldSaleInTenderColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleInTender
            End Get
        End Property

        Public ReadOnly Property fldSaleTaxTotalColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleTaxTotal
            End Get
        End Property

        Public ReadOnly Property fldSaleExportedColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleExported
            End Get
        End Property

        Public ReadOnly Property SaleNotesColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcSaleNotes
            End Get
        End Property

        Public ReadOnly Property SaleInTenderTimestampUtcColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcSaleInTenderTimestampUtc
            End Get
        End Property

        Public ReadOnly Property TableIDColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcTableID
            End Get
        End Property

        Public ReadOnly Property LoyaltyCardIDColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcLoyaltyCardID
            End Get
        End Property

        Public ReadOnly Property LastExportErrorColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcLastExportError
            End Get
        End Property

        Public ReadOnly Property SmsOrderIDColumn As Global.System.Data.DataColumn
            Get
                Return Me.m_dcSmsOrderID
            End Get
        End Property

        ''' <summary>
        ''' Equals Rows.Count, which also counts rows marked deleted until their changes are
        ''' accepted.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Casts the row at the given position to clsDrSales, which succeeds for rows this table
        ''' creates because NewRowFromBuilder makes them as that type. An index outside 0 to Count
        ''' minus 1 throws from Rows.
        ''' </summary>
        Default Public ReadOnly Property Item(index As Integer) As clsDrSales
            Get
                Return CType(Me.Rows(index), clsDrSales)
            End Get
        End Property

        Public Event SalesRowChanging As SalesRowChangeEventHandler

        Public Event SalesRowChanged As SalesRowChangeEventHandler

        Public Event SalesRowDeleting As SalesRowChangeEventHandler

        Public Event SalesRowDeleted As SalesRowChangeEventHandler

        ''' <summary>
        ''' Adds a row that must have been created by this table, for example through NewSalesRow.
        ''' The four non-null columns are checked when the row is added.
        ''' </summary>
        Public Overloads Sub AddSalesRow(row As clsDrSales)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Builds and adds a row from one value per column. The value-type parameters are all
        ''' non-nullable, so this overload cannot leave DBNull in those columns; rows that need
        ''' DBNull there have to be built with NewSalesRow instead.
        ''' </summary>
        Public Overloads Function AddSalesRow(
                ByVal fldSaleID As Long,
                ByVal fldSaleDateTime As Date,
                ByVal fldOperatorCode As Short,
                ByVal fldCustomerID As Long,
                ByVal fldSaleMoneyReceived As Decimal,
                ByVal fldDiscountResonID As Long,
                ByVal fldDiscountTypeID As Long,
                ByVal fldSaleDiscount As Decimal,
                ByVal fldSaleInvoiceNumber As String,
                ByVal fldSaleMarkDown As Decimal,
                ByVal fldSaleComputerName As String,
                ByVal fldSalesShiftID As Long,
                ByVal fldSaleGrandTotalEx As Decimal,
                ByVal fldSaleHoldComment As String,
                ByVal fldSaledHold As Boolean,
                ByVal fldSalePostcode As String,
                ByVal fldSaleComplete As Boolean,
                ByVal fldSaleInTender As String,
                ByVal fldSaleTaxTotal As Decimal,
                ByVal fldSaleExported As Boolean,
                ByVal SaleNotes As String,
                ByVal SaleInTenderTimestampUtc As Date,
                ByVal TableID As Guid,
                ByVal LoyaltyCardID As Guid,
                ByVal LastExportError As String,
                SmsOrderID As Integer
            ) As clsDrSales

            Dim rowclsDrSales As clsDrSales = CType(Me.NewRow, clsDrSales)
            ' Positions must follow the column order set by InitClass, with fldSaleID at index 0
            ' and SmsOrderID at index 25. Swapping two arguments of the same type, such as
            ' fldDiscountResonID and fldDiscountTypeID, stores them in the wrong columns without
            ' any error.
            Dim columnValuesArray() As Object = New Object() _
                 {
                     fldSaleID, fldSaleDateTime, fldOperatorCode, fldCustomerID, fldSaleMoneyReceived,
                     fldDiscountResonID, fldDiscountTypeID, fldSaleDiscount, fldSaleInvoiceNumber, fldSaleMarkDown,
                     fldSaleComputerName, fldSalesShiftID, fldSaleGrandTotalEx, fldSaleHoldComment, fldSaledHold,
                     fldSalePostcode, fldSaleComplete, fldSaleInTender, fldSaleTaxTotal, fldSaleExported,
                     SaleNotes, SaleInTenderTimestampUtc, TableID, LoyaltyCardID, LastExportError, SmsOrderID
                 }

            ' ItemArray assigns the values by position and throws if a value does not suit its
            ' column's type.
            rowclsDrSales.ItemArray = columnValuesArray
            ' The row joins the table only after all values are set, so the non-null checks see
            ' the final values.
            Me.Rows.Add(rowclsDrSales)
            Return rowclsDrSales
        End Function

        ''' <summary>
        ''' InitVars re-binds the clone's column fields by name to the columns the clone actually
        ''' holds, so its typed properties do not point at another table's columns.
        ''' </summary>
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As clsDtSales = CType(MyBase.Clone(), clsDtSales)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Returning the typed class makes Clone and other base methods that build a new table
        ''' produce a clsDtSales rather than a plain DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New clsDtSales()
        End Function

        ''' <summary>
        ''' Looks each column up by its FieldName constant. A name with no matching column leaves
        ''' that field Nothing instead of throwing.
        ''' </summary>
        Friend Sub InitVars()
            Me.m_dcfldSaleID = Me.Columns(FieldNamefldSaleID)
            Me.m_dcfldSaleDateTime = Me.Columns(FieldNamefldSaleDateTime)
            Me.m_dcfldOperatorCode = Me.Columns(FieldNamefldOperatorCode)
            Me.m_dcfldCustomerID = Me.Columns(FieldNamefldCustomerID)
            Me.m_dcfldSaleMoneyReceived = Me.Columns(FieldNamefldSaleMoneyReceived)
            Me.m_dcfldDiscountResonID = Me.Columns(FieldNamefldDiscountResonID)
            Me.m_dcfldDiscountTypeID = Me.Columns(FieldNamefldDiscountTypeID)
            Me.m_dcfldSaleDiscount = Me.Columns(FieldNamefldSaleDiscount)
            Me.m_dcfldSaleInvoiceNumber = Me.Columns(FieldNamefldSaleInvoiceNumber)
            Me.m_dcfldSaleMarkDown = Me.Columns(FieldNamefldSaleMarkDown)
            Me.m_dcfldSaleComputerName = Me.Columns(FieldNamefldSaleComputerName)
            Me.m_dcfldSalesShiftID = Me.Columns(FieldNamefldSalesShiftID)
            Me.m_dcfldSaleGrandTotalEx = Me.Columns(FieldNamefldSaleGrandTotalEx)
            Me.m_dcfldSaleHoldComment = Me.Columns(FieldNamefldSaleHoldComment)
            Me.m_dcfldSaledHold = Me.Columns(FieldNamefldSaledHold)
            Me.m_dcfldSalePostcode = Me.Columns(FieldNamefldSalePostcode)
            Me.m_dcfldSaleComplete = Me.Columns(FieldNamefldSaleComplete)
            Me.m_dcfldSaleInTender = Me.Columns(FieldNamefldSaleInTender)
            Me.m_dcfldSaleTaxTotal = Me.Columns(FieldNamefldSaleTaxTotal)
            Me.m_dcfldSaleExported = Me.Columns(FieldNamefldSaleExported)
            Me.m_dcSaleNotes = Me.Columns(FieldNameSaleNotes)
            Me.m_dcSaleInTenderTimestampUtc = Me.Columns(FieldNameSaleInTenderTimestampUtc)
            Me.m_dcTableID = Me.Columns(FieldNameTableID)
            Me.m_dcLoyaltyCardID = Me.Columns(FieldNameLoyaltyCardID)
            Me.m_dcLastExportError = Me.Columns(FieldNameLastExportError)
            Me.m_dcSmsOrderID = Me.Columns(FieldNameSmsOrderID)
        End Sub

        ''' <summary>
        ''' Creates the 26 columns with their types and null rules, adding them in the order
        ''' AddSalesRow relies on. Only fldSaleID, fldSaleDateTime, fldCustomerID and
        ''' fldSaleMoneyReceived reject DBNull.
        ''' </summary>
        Private Sub InitClass()
            Me.m_dcfldSaleID =
                    New Global.System.Data.DataColumn(FieldNamefldSaleID, GetType(Long),
                        Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldSaleID.AllowDBNull = False
            Me.Columns.Add(Me.m_dcfldSaleID)

            Me.m_dcfldSaleDateTime =
                    New Global.System.Data.DataColumn(FieldNamefldSaleDateTime, GetType(Date),
                        Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldSaleDateTime.AllowDBNull = False
            Me.Columns.Add(Me.m_dcfldSaleDateTime)

            ' From here on, AllowDBNull is set in a With block before the column is added, which
            ' has the same effect as the separate assignment used for the first two columns.
            Me.m_dcfldOperatorCode =
                    New Global.System.Data.DataColumn(FieldNamefldOperatorCode, GetType(Short),
                        Nothing, Global.System.Data.MappingType.Element) With {
                            .AllowDBNull = True
                        }
            Me.Columns.Add(Me.m_dcfldOperatorCode)

            Me.m_dcfldCustomerID =
                    New Global.System.Data.DataColumn(FieldNamefldCustomerID, GetType(Long),
                        Nothing, Global.System.Data.MappingType.Element) With {
                            .AllowDBNull = False
                        }
            Me.Columns.Add(Me.m_dcfldCustomerID)

            Me.m_dcfldSaleMoneyReceived =
                    New Global.System.Data.DataColumn(FieldNamefldSaleMoneyReceived, GetType(Decimal),
                        Nothing, Global.System.Data.MappingType.Element) With {
                            .AllowDBNull = False
                        }
            Me.Columns.Add(Me.m_dcfldSaleMoneyReceived)

            Me.m_dcfldDiscountResonID =
                    New Global.System.Data.DataColumn(FieldNamefldDiscountResonID, GetType(Long),
                        Nothing, Global.System.Data.MappingType.Element) With {
                            .AllowDBNull = True
                        }
            Me.Columns.Add(Me.m_dcfldDiscountResonID)

            Me.m_dcfldDiscountTypeID =
                    New Global.System.Data.DataColumn(FieldNamefldDiscountTypeID, GetType(Long),
                        Nothing, Global.System.Data.MappingType.Element) With {
                            .AllowDBNull = True
                        }
            Me.Columns.Add(Me.m_dcfldDiscountTypeID)

            Me.m_dcfldSaleDiscount =
                   New Global.System.Data.DataColumn(FieldNamefldSaleDiscount, GetType(Decimal),
                        Nothing, Global.System.Data.MappingType.Element) With {
                            .AllowDBNull = True
                        }
            Me.Columns.Add(Me.m_dcfldSaleDiscount)

            Me.m_dcfldSaleInvoiceNumber =
                     New Global.System.Data.DataColumn(FieldNamefldSaleInvoiceNumber, GetType(String),
                        Nothing, Global.System.Data.MappingType.Element) With {
                            .AllowDBNull = True
                        }
            Me.Columns.Add(Me.m_dcfldSaleInvoiceNumber)

            Me.m_dcfldSaleMarkDown =
                    New Global.System.Data.DataColumn(FieldNamefldSaleMarkDown, GetType(Decimal),
                        Nothing, Global.System.Data.MappingType.Element) With {
                            .AllowDBNull = True
                        }
            Me.Columns.Add(Me.m_dcfldSaleMarkDown)

            Me.m_dcfldSaleComputerName =
                    New Global.System.Data.DataColumn(FieldNamefldSaleComputerName, GetType(String),
                        Nothing, Global.System.Data.MappingType.Element) With {
                            .AllowDBNull = True
                        }
            Me.Columns.Add(Me.m_dcfldSaleComputerName)

            Me.m_dcfldSalesShiftID =
                    New Global.System.Data.DataColumn(FieldNamefldSalesShiftID, GetType(Long),
                        Nothing, Global.System.Data.MappingType.Element) With {
                            .AllowDBNull = True
                        }
            Me.Columns.Add(Me.m_dcfldSalesShiftID)

            Me.m_dcfldSaleGrandTotalEx =
                    New Global.System.Data.DataColumn(FieldNamefldSaleGrandTotalEx, GetType(Decimal),
                        Nothing, Global.System.Data.MappingType.Element) With {
                            .AllowDBNull = True
                        }
            Me.Columns.Add(Me.m_dcfldSaleGrandTotalEx)

            Me.m_dcfldSaleHoldComment =
                    New Global.System.Data.DataColumn(FieldNamefldSaleHoldComment, GetType(String),
                        Nothing, Global.System.Data.MappingType.Element) With {
                            .AllowDBNull = True
                        }
            Me.Columns.Add(Me.m_dcfldSaleHoldComment)

            Me.m_dcfldSaledHold =
                    New Global.System.Data.DataColumn(FieldNamefldSaledHold, GetType(Boolean),
                        Nothing, Global.System.Data.MappingType.Element) With {
                            .AllowDBNull = True
                        }
            Me.Columns.Add(Me.m_dcfldSaledHold)

            Me.m_dcfldSalePostcode =
                    New Global.System.Data.DataColumn(FieldNamefldSalePostcode, GetType(String),
                        Nothing, Global.System.Data.MappingType.Element) With {
                            .AllowDBNull = True
                        }
            Me.Columns.Add(Me.m_dcfldSalePostcode)

            Me.m_dcfldSaleComplete =
                    New Global.System.Data.DataColumn(FieldNamefldSaleComplete, GetType(Boolean),
                        Nothing, Global.System.Data.MappingType.Element) With {
                            .AllowDBNull = True
                        }
            Me.Columns.Add(Me.m_dcfldSaleComplete)

            Me.m_dcfldSaleInTender =
                    New Global.System.Data.DataColumn(FieldNamefldSaleInTender, GetType(String),
                        Nothing, Global.System.Data.MappingType.Element) With {
                            .AllowDBNull = True
                        }
            Me.Columns.Add(Me.m_dcfldSaleInTender)

            Me.m_dcfldSaleTaxTotal =
                    New Global.System.Data.DataColumn(FieldNamefldSaleTaxTotal, GetType(Decimal),
                        Nothing, Global.System.Data.MappingType.Element) With {
                            .AllowDBNull = True
                        }
            Me.Columns.Add(Me.m_dcfldSaleTaxTotal)

            Me.m_dcfldSaleExported =
                    New Global.System.Data.DataColumn(FieldNamefldSaleExported, GetType(Boolean),
                        Nothing, Global.System.Data.MappingType.Element) With {
                            .AllowDBNull = True
                        }
            Me.Columns.Add(Me.m_dcfldSaleExported)

            Me.m_dcSaleNotes =
                    New Global.System.Data.DataColumn(FieldNameSaleNotes, GetType(String),
                        Nothing, Global.System.Data.MappingType.Element) With {
                            .AllowDBNull = True
                       }
            Me.Columns.Add(Me.m_dcSaleNotes)

            Me.m_dcSaleInTenderTimestampUtc =
                    New Global.System.Data.DataColumn(FieldNameSaleInTenderTimestampUtc, GetType(Date),
                        Nothing, Global.System.Data.MappingType.Element) With {
                            .AllowDBNull = True
                       }
            Me.Columns.Add(Me.m_dcSaleInTenderTimestampUtc)

            Me.m_dcTableID =
                    New Global.System.Data.DataColumn(FieldNameTableID, GetType(Guid),
                        Nothing, Global.System.Data.MappingType.Element) With {
                            .AllowDBNull = True
                       }
            Me.Columns.Add(Me.m_dcTableID)


            Me.m_dcLoyaltyCardID =
                    New Global.System.Data.DataColumn(FieldNameLoyaltyCardID, GetType(Guid),
                Nothing, Global.System.Data.MappingType.Element) With {
                            .AllowDBNull = True
                       }
            Me.Columns.Add(Me.m_dcLoyaltyCardID)

            Me.m_dcLastExportError =
                    New Global.System.Data.DataColumn(FieldNameLastExportError, GetType(String),
                Nothing, Global.System.Data.MappingType.Element) With {
                            .AllowDBNull = True
                       }
            Me.Columns.Add(Me.m_dcLastExportError)

            ' SmsOrderID is the only Integer column and the last one added, so it sits at index
            ' 25.
            Me.m_dcSmsOrderID =
                    New Global.System.Data.DataColumn(FieldNameSmsOrderID, GetType(Integer),
                Nothing, Global.System.Data.MappingType.Element) With {
                            .AllowDBNull = True
                       }
            Me.Columns.Add(Me.m_dcSmsOrderID)
        End Sub

        ''' <summary>
        ''' NewRow returns a detached clsDrSales whose columns all start as DBNull, so the four
        ''' non-null columns must be set before the row is passed to AddSalesRow.
        ''' </summary>
        Public Function NewSalesRow() As clsDrSales
            Return CType(Me.NewRow, clsDrSales)
        End Function

        ''' <summary>
        ''' The base table calls this from NewRow, including when Fill or Load create rows, so every
        ''' row made by this table is a clsDrSales.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New clsDrSales(builder)
        End Function

        ''' <summary>
        ''' Tells the base table which row type it holds, and the base uses it when it creates
        ''' arrays of rows.
        ''' </summary>
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(clsDrSales)
        End Function

    End Class

End Class
