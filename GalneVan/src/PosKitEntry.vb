Friend Class PosKitEntry

    ''' <summary>Gets the DS row for the kit.</summary>
    Public ReadOnly Property Row As clsDbPosKit.clsDrPosKit
        Get
            Return _Row
        End Get
    End Property
    Private _Row As clsDbPosKit.clsDrPosKit
    ''' <summary>Gets the kit's ID.</summary>
    ''' <value>The kit's ID.</value>
    Public ReadOnly Property ID As Guid
        Get
            Return _ID
        End Get
    End Property
    Private _ID As Guid
    ''' <summary>The code of the kit's product.</summary>
    ''' <value>The code of the kit's product.</value>
    Public ReadOnly Property KitProductCode As String
        Get
            Return _KitProductCode
        End Get
    End Property
    Private _KitProductCode As String
    ''' <summary>The kit's price.</summary>
    Public ReadOnly Property Price As Decimal
        Get
            Return _Price
        End Get
    End Property
    Private _Price As Decimal
    ''' <summary>Specifies whether the kit can be replaced by an interchangeable match.</summary>
    Public ReadOnly Property AllowInterchange As Boolean
        Get
            Return _AllowInterchange
        End Get
    End Property
    Private _AllowInterchange As Boolean
    ''' <summary>Gets a list of the entries for the items that belong to this kit.</summary>
    Public ReadOnly Property Items As New List(Of PosKitItemEntry)
    ''' <summary>Gets the entry for the kit's product.</summary>
    Public ReadOnly Property Product As PosKitProductEntry
        Get
            Return _Product
        End Get
    End Property
    Private _Product As PosKitProductEntry

    ''' <summary>
    ''' Copies the row's values once. Later edits to the row still show through Row, but not through
    ''' ID, KitProductCode, Price or AllowInterchange.
    ''' </summary>
    Public Sub New(drKit As clsDbPosKit.clsDrPosKit, _
                   pkpeProduct As PosKitProductEntry)
        _Row = drKit
        _ID = drKit.PosKitID
        _KitProductCode = drKit.ProductCode
        _Price = drKit.PosKitCost
        _AllowInterchange = drKit.PosKitAllowInterchange
        ' The product entry is stored as given and is not checked against KitProductCode.
        _Product = pkpeProduct
    End Sub

End Class
