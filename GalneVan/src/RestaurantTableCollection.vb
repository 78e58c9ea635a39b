' Keeps a list of RestaurantTable objects and reports every change to it through events.
' Collection(Of T) routes all public add, insert, remove, indexer-set and clear calls into the
' four overridden hooks. Each hook raises a specific event and then CollectionChanged. While a
' table is in the list, the collection listens to its PropertyChanged and relays it as ItemUpdated
' and CollectionItemChanged. The handler is attached on insert or set and detached on remove, set
' or clear, so tables that have left no longer report.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

''' <summary>
''' ListBindable(False) marks the type as not meant to serve as a data-binding list source in
''' designers.
''' </summary>
<ListBindable(False)> _
Public Class RestaurantTableCollection
    Inherits Collection(Of RestaurantTable)

#Region "Destructors"

    ''' <summary>
    ''' Handlers are detached while the items are still present to enumerate. Clearing raises only
    ''' CollectionChanged, with no ItemRemoved for each table.
    ''' </summary>
    Protected Overrides Sub ClearItems()
        Dim rtTable As RestaurantTable
        For Each rtTable In Me
            RemoveHandler rtTable.PropertyChanged, AddressOf OnPropertyChanged
        Next
        MyBase.ClearItems()

        RaiseEvent CollectionChanged(Me, EventArgs.Empty)

    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As RestaurantTable)
        ' The handler is attached before insertion. ItemAdded carries the index the table was
        ' inserted at, and CollectionChanged follows it.
        AddHandler item.PropertyChanged, AddressOf OnPropertyChanged
        MyBase.InsertItem(index, item)

        RaiseEvent ItemAdded(Me, New RestarauntTableCollectionItemEventArgs(index, item))
        RaiseEvent CollectionChanged(Me, EventArgs.Empty)

    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        ' An index at or beyond Count turns the removal into a silent no-op that raises no events.
        If index < MyBase.Count Then
            ' The table is read before removal so ItemRemoved can report it together with the
            ' index it occupied.
            Dim rtTable As RestaurantTable = MyBase.Item(index)
            RemoveHandler rtTable.PropertyChanged, AddressOf OnPropertyChanged
            MyBase.RemoveItem(index)
            RaiseEvent ItemRemoved(Me, New RestarauntTableCollectionItemEventArgs(index, rtTable))
            RaiseEvent CollectionChanged(Me, EventArgs.Empty)

        End If
    End Sub

    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As RestaurantTable)
        ' Same guard as RemoveItem: an index at or beyond Count does nothing and raises nothing.
        If index < MyBase.Count Then
            Dim rtTable As RestaurantTable = MyBase.Item(index)
            ' The old table is unhooked before its slot is overwritten. If the same instance is
            ' set back into its own slot, it is unhooked and then re-hooked, leaving exactly one
            ' subscription.
            RemoveHandler rtTable.PropertyChanged, AddressOf OnPropertyChanged
            MyBase.SetItem(index, item)
            AddHandler item.PropertyChanged, AddressOf OnPropertyChanged
            RaiseEvent ItemChanged(Me, New RestarauntTableCollectionItemChangedEventArgs(index, rtTable, item))
            RaiseEvent CollectionChanged(Me, EventArgs.Empty)

        End If
    End Sub


#End Region


    'Event erizations to expose item adding, removing, and changing
#Region "Events"
    ''' <summary>
    ''' Raised after the table is in place; Index is its position at insertion time.
    ''' </summary>
    Public Event ItemAdded           (ByVal sender As Object, ByVal e As RestarauntTableCollectionItemEventArgs)
    Public Event ItemRemoved         (ByVal sender As Object, ByVal e As RestarauntTableCollectionItemEventArgs)
    Public Event ItemChanged         (ByVal sender As Object, ByVal e As RestarauntTableCollectionItemChangedEventArgs)
    Public Event ItemUpdated         (ByVal sender As Object, ByVal e As RestarauntTableCollectionItemUpdatedEventArgs)
    Public Event CollectionChanged   (ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Unlike the other events, its sender is the table that changed, not the collection.
    ''' </summary>
    Public Event CollectionItemChanged(ByVal sender As Object, ByVal e As EventArgs)

    Public Class RestarauntTableCollectionItemEventArgs : Inherits EventArgs
        Private _Index As Integer
        Private _Table As RestaurantTable
        Public ReadOnly Property Index() As Integer
            Get
                Return _Index
            End Get
        End Property
        Public ReadOnly Property Table() As RestaurantTable
            Get
                Return _Table
            End Get
        End Property

        Public Sub New(ByVal intIndex As Integer, ByVal rtTable As RestaurantTable)
            _Index = intIndex
            _Table = rtTable
        End Sub
    End Class


    ''' <summary>
    ''' Event data for ItemChanged: the slot index plus the table that left it and the one that
    ''' replaced it.
    ''' </summary>
    Public Class RestarauntTableCollectionItemChangedEventArgs : Inherits EventArgs
        Private _Index As Integer
        Private _OldTable As RestaurantTable
        Private _NewTable As RestaurantTable

        Public ReadOnly Property Index() As Integer
            Get
                Return _Index
            End Get
        End Property
        Public ReadOnly Property OldTable() As RestaurantTable
            Get
                Return _OldTable
            End Get
        End Property
        Public ReadOnly Property NewTable() As RestaurantTable
            Get
                Return _NewTable
            End Get
        End Property

        Public Sub New(ByVal intIndex As Integer, ByVal sdcOldTable As RestaurantTable, ByVal sdcNewTable As RestaurantTable)
            _Index = intIndex
            _OldTable = sdcOldTable
            _NewTable = sdcNewTable
        End Sub
    End Class

    ''' <summary>
    ''' Event data for ItemUpdated: the table's position, the table itself, and the property name
    ''' taken from the relayed PropertyChangedEventArgs.
    ''' </summary>
    Public Class RestarauntTableCollectionItemUpdatedEventArgs : Inherits EventArgs
        Private _Index As Integer
        Private _Table As RestaurantTable
        Private _PropertyName As String

        Public ReadOnly Property Index() As Integer
            Get
                Return _Index
            End Get
        End Property
        Public ReadOnly Property Table() As RestaurantTable
            Get
                Return _Table
            End Get
        End Property
        Public ReadOnly Property PropertyName() As String
            Get
                Return _PropertyName
            End Get
        End Property

        Public Sub New(ByVal intIndex As Integer, ByVal rtTable As RestaurantTable, ByVal strPropertyName As String)
            _Index = intIndex
            _Table = rtTable
            _PropertyName = strPropertyName
        End Sub
    End Class


#End Region

#Region "EventSubs"

    ''' <summary>
    ''' Relays a member table's property change. IndexOf returns the first position, so a table
    ''' stored twice has its handler attached twice and raises ItemUpdated twice, both times with
    ''' that first index.
    ''' </summary>
    Private Sub OnPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        Dim rtItem As RestaurantTable = CType(sender, RestaurantTable)
        Dim intIndex As Integer = MyBase.IndexOf(rtItem)

        RaiseEvent ItemUpdated          (Me, New RestarauntTableCollectionItemUpdatedEventArgs(intIndex, rtItem, e.PropertyName))
        RaiseEvent CollectionItemChanged(sender, EventArgs.Empty)

    End Sub

#End Region

End Class
