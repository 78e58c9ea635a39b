Friend Class PosKitItemEntry

    ''' <summary>Gets the DS row for the item.</summary>
    Public ReadOnly Property Row As clsDbPosKitItem.clsDrPosKitItem
        Get
            Return _Row
        End Get
    End Property
    Private _Row As clsDbPosKitItem.clsDrPosKitItem
    ''' <summary>Gets the item's ID.</summary>
    Public ReadOnly Property ID As Guid
        Get
            Return _ID
        End Get
    End Property
    Private _ID As Guid
    ''' <summary>Gets the item's predefined product code.</summary>
    Public ReadOnly Property ProductCode As String
        Get
            Return _ProductCode
        End Get
    End Property
    Private _ProductCode As String
    ''' <summary>Gets the item's required product category ID (if any).</summary>
    Public ReadOnly Property CategoryID As Integer?
        Get
            Return _CategoryID
        End Get
    End Property
    Private _CategoryID As Integer?
    ''' <summary>Gets the item's required product type ID (if any).</summary>
    Public ReadOnly Property TypeID As Integer?
        Get
            Return _TypeID
        End Get
    End Property
    Private _TypeID As Integer?
    ''' <summary>Gets the item's required product location ID (if any).</summary>
    Public ReadOnly Property LocationID As Integer?
        Get
            Return _LocationID
        End Get
    End Property
    Private _LocationID As Integer?
    ''' <summary>Gets the item's required product grade (if any).</summary>
    Public ReadOnly Property Grade As String
        Get
            Return _Grade
        End Get
    End Property
    Private _Grade As String
    ''' <summary>Gets the item's required quantity.</summary>
    Public ReadOnly Property Quantity As Decimal
        Get
            Return _Quantity
        End Get
    End Property
    Private _Quantity As Decimal
    ''' <summary>Gets the item's required quantity tolerance.</summary>
    Public ReadOnly Property Tolerance As Decimal
        Get
            Return _Tolerance
        End Get
    End Property
    Private _Tolerance As Decimal
    ''' <summary>Specifies whether the item can be replaced by an interchangeable match.</summary>
    Public ReadOnly Property AllowInterchange As Boolean
        Get
            Return _AllowInterchange
        End Get
    End Property
    Private _AllowInterchange As Boolean
    ''' <summary>Gets a list of the products that match this item's requirements.</summary>
    Public ReadOnly Property MatchingProducts As New List(Of PosKitProductEntry)

    ''' <summary>
    ''' Copies the row's values once. A null category, type, location or grade leaves that property
    ''' as Nothing, which means the item has no requirement on that attribute.
    ''' </summary>
    Public Sub New(drRow As clsDbPosKitItem.clsDrPosKitItem)
        _Row = drRow
        _ID = drRow.PosKitItemID
        _ProductCode = drRow.ProductCode
        ' Each null flag is checked before its column is read. The four checks are independent, so
        ' any mix of requirements can be present.
        If Not drRow.IsProductCategoryIDNull Then _CategoryID = drRow.ProductCategoryID
        If Not drRow.IsProductTypeIDNull Then _TypeID = drRow.ProductTypeID
        If Not drRow.IsProductLocationIDNull Then _LocationID = drRow.ProductLocationID
        If Not drRow.IsProductGradeNull Then _Grade = drRow.ProductGrade
        ' Quantity and tolerance are read without null checks, so the row must hold values for
        ' both.
        _Quantity = drRow.PosKitItemQty
        _Tolerance = drRow.PosKitItemTolerance
        _AllowInterchange = drRow.PosKitItmeAllowInterchange
    End Sub

End Class
