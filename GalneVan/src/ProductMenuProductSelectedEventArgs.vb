''' <summary>
''' Passed when a product is picked from the product menu. Handlers report back through Close and
''' Result.
''' </summary>
Public Class ProductMenuProductSelectedEventArgs
    Inherits EventArgs

    Private _ProductCode As String

    Public ReadOnly Property ProductCode As String
        Get
            Return _ProductCode
        End Get
    End Property

    Public Property [Close] As Boolean
        Get
            Return m_Close
        End Get
        Set(ByVal value As Boolean)
            m_Close = value
        End Set
    End Property
    Private m_Close As Boolean

    Public Property Result As Nullable(Of Boolean)
        Get
            Return m_Result
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            m_Result = value
        End Set
    End Property
    ''' <summary>
    ''' Nothing means no handler has set a result.
    ''' </summary>
    Private m_Result As Nullable(Of Boolean)

    ''' <summary>
    ''' The product menu that raised the event, the owner for any popup that the pick opens.
    ''' </summary>
    Public ReadOnly Property Window As IWin32Window

    ''' <summary>
    ''' The product of ProductCode (a barcode or PLU, as BarcodeSearch.FromProductMenuEntry reads
    ''' it) and its special, or Nothing.
    ''' </summary>
    Public ReadOnly Property Product As Product
    Public ReadOnly Property Special As Special

    ''' <summary>
    ''' Set when the quantity is to be keyed before the line is added.
    ''' </summary>
    Public Property DoQuantityEntry As Boolean

    ''' <summary>
    ''' A price (inc tax) that the menu gives for the product instead of its own; Nothing for none.
    ''' </summary>
    Public Property PriceIncTaxFromProductMenu As Decimal?

    Public Sub New(ByVal strProductCode As String, Optional ByVal iwWindow As IWin32Window = Nothing)
        _ProductCode = strProductCode
        _Window = iwWindow
        _Product = BarcodeSearch.FromProductMenuEntry(strProductCode)
        If _Product IsNot Nothing AndAlso Cache.SpecialsByCode.ContainsKey(_Product.ProductCode) Then _Special = Cache.SpecialsByCode(_Product.ProductCode)
    End Sub
End Class
