' Defines the typed DataTable that GetShiftPayments creates and fills, nested inside
' clsDbPosPaymentsTransaction. It holds one DataColumn field per table column, exposed through
' read-only Column properties, and declares row change events typed with
' PosPaymentsTransactionRowChangeEventHandler. The default constructor sets the table name and
' calls InitClass between BeginInit and EndInit. Another constructor copies table-level settings
' from an existing DataTable, and the serialization constructor calls InitVars after the base
' class restores the table.
Option Explicit On
Option Strict On

Imports System.Data.SqlTypes
Imports GalneVan.modGlobals

Partial Public Class clsDbPosPaymentsTransaction

    Partial Public Class clsDtPosPaymentsTransaction

        Inherits TypedTableBase(Of clsDrPosPaymentsTransaction)

#Region "Class Level Declarations"

        ''' <summary>
        ''' The Column properties return these fields, which hold Nothing until they are assigned.
        ''' </summary>
        Private m_dcTransactionGuid As DataColumn
        Private m_dcTransactionSaleID As DataColumn
        Private m_dcTransactionPaymentID As DataColumn
        Private m_dcTransactionAmount As DataColumn
        Private m_dcTransactionAmount2 As DataColumn
        Private m_dcTransactonReceipt As DataColumn
        Private m_dcTransactionRef As DataColumn
        Private m_dcTransactionAuthNo As DataColumn
        Private m_dcTransactionTimestamp As DataColumn
        Private m_dcTransactionReversed As DataColumn
        Private m_dcTransactionReversal As DataColumn
        Private m_dcTransactionReversalOf As DataColumn
        Private m_dcTransactionAmountRounded As DataColumn

#End Region

#Region "Events"

        Public Event PosPaymentsTransactionRowChanging As PosPaymentsTransactionRowChangeEventHandler
        Public Event PosPaymentsTransactionRowChanged As PosPaymentsTransactionRowChangeEventHandler
        Public Event PosPaymentsTransactionRowDeleting As PosPaymentsTransactionRowChangeEventHandler
        Public Event PosPaymentsTransactionRowDeleted As PosPaymentsTransactionRowChangeEventHandler

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Fixes TableName to PosPaymentsTransaction before InitClass runs.
        ''' </summary>
        Public Sub New()

            Me.TableName = "PosPaymentsTransaction"
            ' BeginInit and EndInit bracket InitClass, so the table's setup is finished as one
            ' unit.
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()

        End Sub

        ''' <summary>
        ''' Copies only table-level settings from an existing table, not its columns or rows.
        ''' table.DataSet must not be Nothing, because each setting is compared with the DataSet's
        ''' value. A setting is copied only when it differs from the DataSet's, so matching values
        ''' stay inherited.
        ''' </summary>
        Friend Sub New(table As DataTable)

            Me.TableName = table.TableName

            If table.CaseSensitive <> table.DataSet.CaseSensitive Then
                Me.CaseSensitive = table.CaseSensitive
            End If

            ' Compares locales by their ToString names rather than as objects.
            If CType(table.Locale.ToString(), String) <> CType(table.DataSet.Locale.ToString(), String) Then
                Me.Locale = table.Locale
            End If

            If CType(table.Namespace, String) <> CType(table.DataSet.Namespace, String) Then
                Me.Namespace = table.Namespace
            End If

            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity

        End Sub

        ''' <summary>
        ''' Used when the table is deserialized. The base constructor restores the serialized data,
        ''' and InitVars runs afterwards.
        ''' </summary>
        Protected Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)

            MyBase.New(info, context)
            Me.InitVars()

        End Sub

#End Region

        ''' <summary>
        ''' Like the other Column properties, returns the stored field as is, so it gives Nothing if
        ''' the field was never set.
        ''' </summary>
        Public ReadOnly Property TransactionGuidColumn() As DataColumn
            Get
                Return Me.m_dcTransactionGuid
            End Get
        End Property

        Public ReadOnly Property TransactionSaleIDColumn() As DataColumn
            Get
                Return Me.m_dcTransactionSaleID
            End Get
        End Property

        Public ReadOnly Property TransactionPaymentIDColumn() As DataColumn
            Get
                Return Me.m_dcTransactionPaymentID
            End Get
        End Property

        Public ReadOnly Property TransactionAmountColumn() As DataColumn
            Get
                Return Me.m_dcTransactionAmount
            End Get
        End Property

        Public ReadOnly Property TransactionAmount2Column() As DataColumn
            Get
                Return Me.m_dcTransactionAmount2
            End Get
        End Property

        Public ReadOnly Property TransactonReceiptColumn() As DataColumn
            Get
                Return Me.m_dcTransactonReceipt
            End Get
        End Property

        Public ReadOnly Property TransactionRefColumn() As DataColumn
            Get
                Return Me.m_dcTransactionRef
            End Get
        End Property

        Public ReadOnly Property TransactionAuthNoColumn() As DataColumn
            Get
                Return Me.m_dcTransactionAuthNo
            End Get
        End Property

        Public ReadOnly Property TransactionTimestampColumn() As DataColumn
            Get
                Return Me.m_dcTransactionTimestamp
            End Get
        End Property

        Public ReadOnly Property TransactionReversedColumn() As DataColumn
            Get
                Return Me.m_dcTransactionReversed
            End Get
        End Property

    End Class

End Class
