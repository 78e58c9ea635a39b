''' <summary>
''' Holds a point-of-sale kit and its component items as read-only snapshots copied from DbPcsPosKit
''' and DbPcsPosKitItem records. A PosKit takes its ID, product code, price and interchange flag
''' from its source row, and keeps the Product passed in alongside it. A PosKitItem copies an item
''' row's product code, optional category, type and location IDs, grade, quantity, tolerance and
''' interchange flag. Neither constructor fills the Items or MatchingProducts lists; both start
''' empty and their getters return the live list, so whatever code assembles a kit adds items and
''' candidate products through them directly.
''' </summary>
Public Class PosKit

    ' This needs to be a GUID to allow us to track individual kits
    Private _ID As Guid
    Public ReadOnly Property ID() As Guid
        Get
            Return _ID
        End Get
    End Property

    ' The ProductCode for the kit product
    Private _KitProductCode As String
    Public ReadOnly Property KitProductCode() As String
        Get
            Return _KitProductCode
        End Get
    End Property

    Private _Price As Decimal
    Public ReadOnly Property Price() As Decimal
        Get
            Return _Price
        End Get
    End Property

    Private _AllowInterchange As Boolean
    Public ReadOnly Property AllowInterchange() As Boolean
        Get
            Return _AllowInterchange
        End Get
    End Property

    ''' <summary>
    ''' Created empty with each instance and returned by reference from Items, so anything added
    ''' through that property changes this kit's contents even though the property is read-only.
    ''' </summary>
    Private _Items As New List(Of PosKitItem)
    Public ReadOnly Property Items() As List(Of PosKitItem)
        Get
            Return _Items
        End Get
    End Property

    Private _Product As Product
    Public ReadOnly Property Product() As Product
        Get
            Return _Product
        End Get
    End Property

    ''' <summary>
    ''' Price is taken from the source's PosKitCost member. pProduct is stored as given, with no
    ''' comparison against KitProductCode.
    ''' </summary>
    Public Sub New(ByVal pkSource As DbPcsPosKit, ByVal pProduct As Product)
        _ID = pkSource.PosKitID
        _KitProductCode = pkSource.ProductCode
        _Price = pkSource.PosKitCost
        _AllowInterchange = pkSource.PosKitAllowInterchange
        _Product = pProduct
    End Sub

End Class

Public Class PosKitItem

    Private _ID As Guid
    Public ReadOnly Property ID() As Guid
        Get
            Return _ID
        End Get
    End Property

    ' The ProductCode of the specified item
    Private _ProductCode As String
    Public ReadOnly Property ProductCode() As String
        Get
            Return _ProductCode
        End Get
    End Property

    ''' <summary>
    ''' Nullable, like TypeID and LocationID below, so an item row may leave any of these unset.
    ''' </summary>
    Private _CategoryID As Integer?
    Public ReadOnly Property CategoryID() As Integer?
        Get
            Return _CategoryID
        End Get
    End Property

    Private _TypeID As Integer?
    Public ReadOnly Property TypeID() As Integer?
        Get
            Return _TypeID
        End Get
    End Property

    Private _LocationID As Integer?
    Public ReadOnly Property LocationID() As Integer?
        Get
            Return _LocationID
        End Get
    End Property

    Private _Grade As String
    Public ReadOnly Property Grade() As String
        Get
            Return _Grade
        End Get
    End Property

    Private _Quantity As Decimal
    Public ReadOnly Property Quantity() As Decimal
        Get
            Return _Quantity
        End Get
    End Property

    Private _Tolerance As Decimal
    Public ReadOnly Property Tolerance() As Decimal
        Get
            Return _Tolerance
        End Get
    End Property

    Private _AllowInterchange As Boolean
    Public ReadOnly Property AllowInterchange() As Boolean
        Get
            Return _AllowInterchange
        End Get
    End Property

    ''' <summary>
    ''' Starts empty and, like PosKit.Items, is handed out by reference so callers can fill it.
    ''' </summary>
    Private _MatchingProducts As New List(Of Product)
    Public ReadOnly Property MatchingProducts() As List(Of Product)
        Get
            Return _MatchingProducts
        End Get
    End Property

    ''' <summary>
    ''' Copies each field from pkiSource, taking the interchange flag from its
    ''' PosKitItmeAllowInterchange member.
    ''' </summary>
    Public Sub New(ByVal pkiSource As DbPcsPosKitItem)

        _ID = pkiSource.PosKitItemID
        _ProductCode = pkiSource.ProductCode
        _CategoryID = pkiSource.ProductCategoryID
        _TypeID = pkiSource.ProductTypeID
        _LocationID = pkiSource.ProductLocationID
        _Grade = pkiSource.ProductGrade
        _Quantity = pkiSource.PosKitItemQty
        _Tolerance = pkiSource.PosKitItemTolerance
        _AllowInterchange = pkiSource.PosKitItmeAllowInterchange

    End Sub

End Class
