Partial Public NotInheritable Class clsDbPOSKitItem

    '''+++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' A DataTable class to hold [POSKitItem]
    ''' </summary>
    ''' <remarks>Generated: 2012/03/05 - Auto-generated. DO NOT EDIT.</remarks>
    Partial Public Class clsDtPOSKitItem
        Inherits System.Data.TypedTableBase(Of clsDrPOSKitItem)

#Region "Columns"
#End Region

#Region "Events"
#End Region

#Region "Constructors"
        Public Sub New()
            MyBase.New()
            Me.TableName = "POSKitItem"
            Me.BeginInit()
            InitClass()
            Me.EndInit()
        End Sub
        Friend Sub New(ByVal table As DataTable)
            MyBase.New()
            Me.TableName = table.TableName
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If table.Locale.ToString <> table.DataSet.Locale.ToString Then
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
            Me.InitVars()
        End Sub
#End Region

#Region "Column Accessors"
        Public ReadOnly Property POSKitItemIDColumn() As DataColumn
            Get
                Return Me.m_dcPOSKitItemID
            End Get
        End Property

        Public ReadOnly Property POSKitIDColumn() As DataColumn
            Get
                Return Me.m_dcPOSKitID
            End Get
        End Property

        Public ReadOnly Property ProductCodeColumn() As DataColumn
            Get
                Return Me.m_dcProductCode
            End Get
        End Property

        Public ReadOnly Property ProductCategoryIDColumn() As DataColumn
            Get
                Return Me.m_dcProductCategoryID
            End Get
        End Property

        Public ReadOnly Property ProductTypeIDColumn() As DataColumn
            Get
                Return Me.m_dcProductTypeID
            End Get
        End Property

        Public ReadOnly Property ProductLocationIDColumn() As DataColumn
            Get
                Return Me.m_dcProductLocationID
            End Get
        End Property

        Public ReadOnly Property ProductGradeColumn() As DataColumn
            Get
                Return Me.m_dcProductGrade
            End Get
        End Property

        Public ReadOnly Property POSKitItemQtyColumn() As DataColumn
            Get
                Return Me.m_dcPOSKitItemQty
            End Get
        End Property

        Public ReadOnly Property POSKitItemToleranceColumn() As DataColumn
            Get
                Return Me.m_dcPOSKitItemTolerance
            End Get
        End Property

        Public ReadOnly Property POSKitItmeAllowInterchangeColumn() As DataColumn
            Get
                Return Me.m_dcPOSKitItmeAllowInterchange
            End Get
        End Property

        Public ReadOnly Property POSKitItemIsActiveColumn() As DataColumn
            Get
                Return Me.m_dcPOSKitItemIsActive
            End Get
        End Property

        Public ReadOnly Property POSKitItemCreatedColumn() As DataColumn
            Get
                Return Me.m_dcPOSKitItemCreated
            End Get
        End Property

        Public ReadOnly Property POSKitItemModifiedColumn() As DataColumn
            Get
                Return Me.m_dcPOSKitItemModified
            End Get
        End Property

#End Region

#Region "Rows"
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrPOSKitItem
            Get
                Return CType(Me.Rows(index), clsDrPOSKitItem)
            End Get
        End Property

#End Region

    End Class

End Class
