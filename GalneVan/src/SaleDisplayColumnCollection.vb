' Holds SaleDisplayColumn items and reports every change to the list and to its members through
' events. Each of Collection's protected hooks (insert, set, remove, clear) attaches or detaches
' the item's PropertyChanged handler, calls the base method, then raises a specific event followed
' by CollectionChanged. While a column is held, its property changes are forwarded as ItemUpdated,
' carrying the column's current index, and then CollectionItemChanged.
Imports System.ComponentModel

''' <summary>
''' ListBindable(False) tells designers not to offer this list as a data-binding source.
''' </summary>
<ListBindable(False)>
Public Class SaleDisplayColumnCollection
    Inherits ObjectModel.Collection(Of SaleDisplayColumn)


    ''' <summary>
    ''' Every column is detached before the base clear so that cleared columns stop raising updates
    ''' here. A clear raises only CollectionChanged, not one ItemRemoved per column.
    ''' </summary>
    Protected Overrides Sub ClearItems()
        For Each sdcColumn As SaleDisplayColumn In Me
            RemoveHandler sdcColumn.PropertyChanged, AddressOf OnPropertyChanged
        Next
        MyBase.ClearItems()
        RaiseEvent CollectionChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Add and Insert both arrive here, and the index is where the item lands. For example, Add on
    ''' a three-item list passes 3.
    ''' </summary>
    Protected Overrides Sub InsertItem(intIndex As Integer, sdcItem As SaleDisplayColumn)
        AddHandler sdcItem.PropertyChanged, AddressOf OnPropertyChanged
        MyBase.InsertItem(intIndex, sdcItem)
        RaiseEvent ItemAdded(Me, New SaleDisplayColumnCollectionItemEventArgs(intIndex, sdcItem))
        RaiseEvent CollectionChanged(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub RemoveItem(intIndex As Integer)
        ' The item is read before the base removal, because afterwards this index holds the next
        ' item or is past the end.
        Dim sdcItem As SaleDisplayColumn = Me(intIndex)
        RemoveHandler sdcItem.PropertyChanged, AddressOf OnPropertyChanged
        MyBase.RemoveItem(intIndex)
        RaiseEvent ItemRemoved(Me, New SaleDisplayColumnCollectionItemEventArgs(intIndex, sdcItem))
        RaiseEvent CollectionChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' The indexer setter arrives here. If the same instance is assigned to its own slot, it is
    ''' detached and then reattached, so it keeps exactly one subscription.
    ''' </summary>
    Protected Overrides Sub SetItem(intIndex As Integer, sdcItem As SaleDisplayColumn)
        Dim sdcOldItem As SaleDisplayColumn = Me(intIndex)
        RemoveHandler sdcOldItem.PropertyChanged, AddressOf OnPropertyChanged

        MyBase.SetItem(intIndex, sdcItem)
        AddHandler sdcItem.PropertyChanged, AddressOf OnPropertyChanged
        RaiseEvent ItemChanged(Me, New SaleDisplayColumnCollectionItemChangedEventArgs(intIndex, sdcOldItem, sdcItem))
        RaiseEvent CollectionChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' The index is found by searching the list on each change. A column added twice is subscribed
    ''' twice, so this runs twice and both events report its first position.
    ''' </summary>
    Private Sub OnPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        Dim sdcColumn As SaleDisplayColumn = CType(sender, SaleDisplayColumn)
        Dim intIndex As Integer = IndexOf(sdcColumn)
        RaiseEvent ItemUpdated(Me, New SaleDisplayColumnCollectionItemUpdatedEventArgs(intIndex, sdcColumn, e.PropertyName))
        ' Unlike the other events, this one passes the column rather than the collection as
        ' sender.
        RaiseEvent CollectionItemChanged(sender, EventArgs.Empty)
    End Sub

#Region "Events"
    Public Event ItemAdded(ByVal sender As Object, ByVal e As SaleDisplayColumnCollectionItemEventArgs)
    Public Event ItemRemoved(ByVal sender As Object, ByVal e As SaleDisplayColumnCollectionItemEventArgs)
    Public Event ItemChanged(ByVal sender As Object, ByVal e As SaleDisplayColumnCollectionItemChangedEventArgs)
    Public Event ItemUpdated(ByVal sender As Object, ByVal e As SaleDisplayColumnCollectionItemUpdatedEventArgs)
    Public Event CollectionChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event CollectionItemChanged(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Event data for ItemAdded and ItemRemoved. For a removal, Index is the position the column
    ''' held before it was removed.
    ''' </summary>
    Public Class SaleDisplayColumnCollectionItemEventArgs
        Inherits EventArgs
#Region "Variables"
        Private _Index As Integer
        Private _Column As SaleDisplayColumn
#End Region

#Region "Properties"
        Public ReadOnly Property Index() As Integer
            Get
                Return _Index
            End Get
        End Property

        Public ReadOnly Property Column() As SaleDisplayColumn
            Get
                Return _Column
            End Get
        End Property
#End Region

        Public Sub New(ByVal intIndex As Integer, ByVal sdcColumn As SaleDisplayColumn)
            _Index = intIndex
            _Column = sdcColumn
        End Sub
    End Class

    ''' <summary>
    ''' Event data for ItemChanged, holding both the replaced column and its replacement at the same
    ''' index.
    ''' </summary>
    Public Class SaleDisplayColumnCollectionItemChangedEventArgs
        Inherits EventArgs

#Region "Variables"
        Private _Index As Integer
        Private _OldColumn As SaleDisplayColumn
        Private _NewColumn As SaleDisplayColumn
#End Region

#Region "Properties"
        Public ReadOnly Property Index() As Integer
            Get
                Return _Index
            End Get
        End Property

        Public ReadOnly Property OldColumn() As SaleDisplayColumn
            Get
                Return _OldColumn
            End Get
        End Property

        Public ReadOnly Property NewColumn() As SaleDisplayColumn
            Get
                Return _NewColumn
            End Get
        End Property
#End Region

        Public Sub New(ByVal intIndex As Integer, ByVal sdcOldColumn As SaleDisplayColumn, ByVal sdcNewColumn As SaleDisplayColumn)
            _Index = intIndex
            _OldColumn = sdcOldColumn
            _NewColumn = sdcNewColumn
        End Sub
    End Class

    ''' <summary>
    ''' Event data for ItemUpdated. PropertyName is taken unchanged from the column's own
    ''' PropertyChangedEventArgs.
    ''' </summary>
    Public Class SaleDisplayColumnCollectionItemUpdatedEventArgs
        Inherits EventArgs

#Region "Variables"
        Private _Index As Integer
        Private _Column As SaleDisplayColumn
        Private _PropertyName As String
#End Region

#Region "Properties"
        Public ReadOnly Property Index() As Integer
            Get
                Return _Index
            End Get
        End Property

        Public ReadOnly Property Column() As SaleDisplayColumn
            Get
                Return _Column
            End Get
        End Property
        Public ReadOnly Property PropertyName() As String
            Get
                Return _PropertyName
            End Get
        End Property
#End Region

        Public Sub New(ByVal intIndex As Integer, ByVal sdcColumn As SaleDisplayColumn, ByVal strPropertyName As String)
            _Index = intIndex
            _Column = sdcColumn
            _PropertyName = strPropertyName
        End Sub
    End Class
#End Region

End Class
