' Typed DataTable for PosReceipts rows, nested in clsDbPosReceipts, exposing its three column
' objects, a row count and an indexer that casts rows to clsDrPosReceipts. The parameterless
' constructor names the table and builds its columns through InitClass between BeginInit and
' EndInit, and the serialization constructor calls InitVars to rebind the column fields.
Partial Public NotInheritable Class clsDbPosReceipts

    Partial Public Class clsDtPosReceipts
        Inherits TypedTableBase(Of clsDrPosReceipts)

        Private m_dcReceiptName As DataColumn
        Private m_dcReceiptSortOrder As DataColumn
        Private m_dcReceiptXslt As DataColumn

        Public Sub New()
            MyBase.New()
            Me.TableName = "PosReceipts"
            Me.BeginInit()
            InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies CaseSensitive, Locale and Namespace only where the source differs from its
        ''' DataSet, so table.DataSet must not be Nothing. InitClass is not called here, so the
        ''' column fields stay Nothing.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New()
            Me.TableName = table.TableName
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If table.Locale.ToString() <> table.DataSet.Locale.ToString() Then
                Me.Locale = table.Locale
            End If
            If table.Namespace <> table.DataSet.Namespace Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            InitVars()
        End Sub

        ' Column ReceiptName
        Public ReadOnly Property ReceiptNameColumn() As DataColumn
            Get
                Return m_dcReceiptName
            End Get
        End Property

        ' Column ReceiptSortOrder
        Public ReadOnly Property ReceiptSortOrderColumn() As DataColumn
            Get
                Return m_dcReceiptSortOrder
            End Get
        End Property

        ' Column ReceiptXslt
        Public ReadOnly Property ReceiptXsltColumn() As DataColumn
            Get
                Return m_dcReceiptXslt
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Casts the row at index to the typed row; an index outside 0 to Count - 1 fails in Rows.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrPosReceipts
            Get
                Return CType(Me.Rows(index), clsDrPosReceipts)
            End Get
        End Property

        Public Event PosReceiptsRowChanging As PosReceiptsRowChangeEventHandler

    End Class

End Class
