''' <summary>
''' Holds a read-only product option item copied from its database row. ProductCollection is a
''' Product collection that re-raises each member's PropertyChanged as one ProductUpdated event,
''' naming the product and property. Every insert, replace, remove and clear adds or removes the
''' handler in step with the contents, so only current members report changes.
''' </summary>
Public Class ProductOptionItem

    Public ReadOnly Property ID As Guid

    Public ReadOnly Property Order As Integer

    Public ReadOnly Property Name As String

    Public ReadOnly Property ProductCode As String

    Public Sub New(ppoiPosProductOptionItem As DbPcsPosProductOptionItem)
        _ID = ppoiPosProductOptionItem.PosProductOptionItemID
        _Order = ppoiPosProductOptionItem.PosProductOptionItemOrder
        _Name = ppoiPosProductOptionItem.PosProductOptionItemName
        _ProductCode = ppoiPosProductOptionItem.ProductCode
    End Sub

End Class

Public Class ProductCollection
    Inherits ObjectModel.Collection(Of Product)

    Public Class ProductUpdatedEventArgs
        Inherits EventArgs

        Public ReadOnly Property Product As Product

        Public ReadOnly Property PropertyName As String

        Public Sub New(pProduct As Product, strPropertyName As String)
            _Product = pProduct
            _PropertyName = strPropertyName
        End Sub

    End Class

    Public Event ProductUpdated(sender As Object, e As ProductUpdatedEventArgs)

    ''' <summary>
    ''' A product inserted twice gets two handlers and raises ProductUpdated twice for each change.
    ''' </summary>
    Protected Overrides Sub InsertItem(index As Integer, item As Product)
        MyBase.InsertItem(index, item)
        AddHandler item.PropertyChanged, AddressOf PropertyChanged
    End Sub

    ''' <summary>
    ''' The handler is removed before the base removal, while Item(index) still refers to the
    ''' outgoing product.
    ''' </summary>
    Protected Overrides Sub RemoveItem(index As Integer)
        RemoveHandler Item(index).PropertyChanged, AddressOf PropertyChanged
        MyBase.RemoveItem(index)
    End Sub

    ''' <summary>
    ''' The old product's handler is removed before it is replaced, so it no longer reports changes.
    ''' </summary>
    Protected Overrides Sub SetItem(index As Integer, item As Product)
        RemoveHandler Me.Item(index).PropertyChanged, AddressOf PropertyChanged
        MyBase.SetItem(index, item)
        AddHandler item.PropertyChanged, AddressOf PropertyChanged
    End Sub

    ''' <summary>
    ''' Handlers are detached while the items are still present, since after the base clear the
    ''' collection can no longer reach them.
    ''' </summary>
    Protected Overrides Sub ClearItems()
        For Each pItem As Product In Me
            RemoveHandler pItem.PropertyChanged, AddressOf PropertyChanged
        Next
        MyBase.ClearItems()
    End Sub

    ''' <summary>
    ''' The collection itself is the event sender, and the changed product travels in the event
    ''' args.
    ''' </summary>
    Private Sub PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs)
        RaiseEvent ProductUpdated(Me, New ProductUpdatedEventArgs(CType(sender, Product), e.PropertyName))
    End Sub


End Class
