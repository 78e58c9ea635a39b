' Keeps a list of ProductDisplayColumn objects and reports both changes to the list and property
' changes of its members through events. The four Collection(Of T) hooks (InsertItem, RemoveItem,
' SetItem and ClearItems) attach or detach a PropertyChanged handler on each column, so the
' collection listens only to columns it currently holds. Each hook then raises a specific item
' event, where there is one, followed by CollectionChanged. A member's PropertyChanged is passed
' on as ItemUpdated, with the column's current index and the property name, followed by
' CollectionItemChanged. Three nested EventArgs classes carry the index and columns for these
' events.
Imports System.Collections.ObjectModel

''' <summary>
''' ListBindable(False) tells designers and data-binding tools not to offer this collection as a
''' list data source.
''' </summary>
<System.ComponentModel.ListBindable(False)>
Public Class ProductDisplayColumnCollection

    Inherits Collection(Of ProductDisplayColumn)

#Region " Change Detection "

    Public Delegate Sub ItemAddedEventHandler(ByVal sender As Object, ByVal e As ProductDisplayColumnCollection.ProductDisplayColumnCollectionItemEventArgs)
    Public Delegate Sub ItemRemovedEventHandler(ByVal sender As Object, ByVal e As ProductDisplayColumnCollection.ProductDisplayColumnCollectionItemEventArgs)
    Public Delegate Sub ItemChangedEventHandler(ByVal sender As Object, ByVal e As ProductDisplayColumnCollection.ProductDisplayColumnCollectionItemChangedEventArgs)
    Public Delegate Sub ItemUpdatedEventHandler(ByVal sender As Object, ByVal e As ProductDisplayColumnCollection.ProductDisplayColumnCollectionItemUpdatedEventArgs)
    Public Delegate Sub CollectionChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub CollectionItemChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)

    Public Event ItemAdded As ProductDisplayColumnCollection.ItemAddedEventHandler
    Public Event ItemRemoved As ProductDisplayColumnCollection.ItemRemovedEventHandler
    Public Event ItemChanged As ProductDisplayColumnCollection.ItemChangedEventHandler
    Public Event ItemUpdated As ProductDisplayColumnCollection.ItemUpdatedEventHandler
    Public Event CollectionChanged As ProductDisplayColumnCollection.CollectionChangedEventHandler
    ''' <summary>
    ''' Unlike the other events, CollectionItemChanged is raised with the changed column as sender,
    ''' not the collection.
    ''' </summary>
    Public Event CollectionItemChanged As ProductDisplayColumnCollection.CollectionItemChangedEventHandler

    ''' <summary>
    ''' Arguments for ItemAdded and ItemRemoved. For a removal, Index is the position the column
    ''' held before it was taken out.
    ''' </summary>
    Public Class ProductDisplayColumnCollectionItemEventArgs

        Inherits System.EventArgs

        Private _Index As Integer
        Private _Column As ProductDisplayColumn

        Public ReadOnly Property Index() As Integer
            Get
                Return Me._Index
            End Get
        End Property

        Public ReadOnly Property Column() As ProductDisplayColumn
            Get
                Return Me._Column
            End Get
        End Property

        Public Sub New(ByVal intIndex As Integer, ByVal sdcColumn As ProductDisplayColumn)

            MyBase.New()
            Me._Index = intIndex
            Me._Column = sdcColumn

        End Sub

    End Class

    ''' <summary>
    ''' Arguments for ItemChanged, raised when the column at Index is replaced by another one.
    ''' </summary>
    Public Class ProductDisplayColumnCollectionItemChangedEventArgs

        Inherits System.EventArgs

        Private _Index As Integer
        Private _OldColumn As ProductDisplayColumn
        Private _NewColumn As ProductDisplayColumn

        Public ReadOnly Property Index() As Integer
            Get
                Return Me._Index
            End Get
        End Property

        Public ReadOnly Property OldColumn() As ProductDisplayColumn
            Get
                Return Me._OldColumn
            End Get
        End Property

        Public ReadOnly Property NewColumn() As ProductDisplayColumn
            Get
                Return Me._NewColumn
            End Get
        End Property

        Public Sub New(ByVal intIndex As Integer, ByVal sdcOldColumn As ProductDisplayColumn, ByVal sdcNewColumn As ProductDisplayColumn)

            MyBase.New()
            Me._Index = intIndex
            Me._OldColumn = sdcOldColumn
            Me._NewColumn = sdcNewColumn

        End Sub

    End Class

    ''' <summary>
    ''' Arguments for ItemUpdated. PropertyName is passed through unchanged from the column's
    ''' PropertyChanged event.
    ''' </summary>
    Public Class ProductDisplayColumnCollectionItemUpdatedEventArgs

        Inherits System.EventArgs

        Private _Index As Integer
        Private _Column As ProductDisplayColumn
        Private _PropertyName As String

        Public ReadOnly Property Index() As Integer
            Get
                Return Me._Index
            End Get
        End Property

        Public ReadOnly Property Column() As ProductDisplayColumn
            Get
                Return Me._Column
            End Get
        End Property

        Public ReadOnly Property PropertyName() As String
            Get
                Return Me._PropertyName
            End Get
        End Property

        Public Sub New(ByVal intIndex As Integer, ByVal sdcColumn As ProductDisplayColumn, ByVal strPropertyName As String)

            MyBase.New()
            Me._Index = intIndex
            Me._Column = sdcColumn
            Me._PropertyName = strPropertyName

        End Sub

    End Class

#End Region

#Region " Overrides "

    ''' <summary>
    ''' Handlers are detached before the base clear runs, because afterwards the loop would find
    ''' nothing and the old columns would go on reporting to this collection. Only CollectionChanged
    ''' is raised here; no ItemRemoved is raised for each column.
    ''' </summary>
    Protected Overrides Sub ClearItems()

        Dim sdcColumn As ProductDisplayColumn
        For Each sdcColumn In Me

            RemoveHandler sdcColumn.PropertyChanged, AddressOf Me.OnPropertyChanged

        Next

        MyBase.ClearItems()

        RaiseEvent CollectionChanged(Me, EventArgs.Empty)

    End Sub

    ''' <summary>
    ''' The handler is attached before the base insert, and both events are raised after it, so
    ''' listeners already see the new item in place. For example, inserting at 0 into three items
    ''' reports index 0, with Count now 4.
    ''' </summary>
    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ProductDisplayColumn)

        AddHandler item.PropertyChanged, AddressOf Me.OnPropertyChanged

        MyBase.InsertItem(index, item)

        RaiseEvent ItemAdded(Me, New ProductDisplayColumnCollection.ProductDisplayColumnCollectionItemEventArgs(index, item))
        RaiseEvent CollectionChanged(Me, EventArgs.Empty)

    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)

        ' An index at or past Count is ignored without raising any event. A negative index still
        ' reaches MyBase.Item.
        If index < MyBase.Count Then

            ' The column is taken before removal so that ItemRemoved can report it after it has
            ' left the list.
            Dim sdcColumn As ProductDisplayColumn = MyBase.Item(index)

            RemoveHandler sdcColumn.PropertyChanged, AddressOf Me.OnPropertyChanged

            MyBase.RemoveItem(index)

            RaiseEvent ItemRemoved(Me, New ProductDisplayColumnCollection.ProductDisplayColumnCollectionItemEventArgs(index, sdcColumn))
            RaiseEvent CollectionChanged(Me, EventArgs.Empty)

        End If

    End Sub

    ''' <summary>
    ''' Only the outgoing column's handler is removed and only the incoming one's is added, so the
    ''' number of subscriptions stays equal to the number of held columns. The same index guard as
    ''' RemoveItem applies.
    ''' </summary>
    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As ProductDisplayColumn)

        If index < MyBase.Count Then

            Dim sdcOldColumn As ProductDisplayColumn = MyBase.Item(index)

            RemoveHandler sdcOldColumn.PropertyChanged, AddressOf Me.OnPropertyChanged

            MyBase.SetItem(index, item)

            AddHandler item.PropertyChanged, AddressOf Me.OnPropertyChanged

            RaiseEvent ItemChanged(Me, New ProductDisplayColumnCollection.ProductDisplayColumnCollectionItemChangedEventArgs(index, sdcOldColumn, item))
            RaiseEvent CollectionChanged(Me, EventArgs.Empty)

        End If

    End Sub

#End Region

#Region " Events "

    ''' <summary>
    ''' IndexOf returns the first match. If one column is held twice, its handler is attached twice,
    ''' so each of its changes raises ItemUpdated twice, both times with the first index.
    ''' </summary>
    Private Sub OnPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)

        Dim sdcColumn As ProductDisplayColumn = CType(sender, ProductDisplayColumn)
        Dim intIndex As Integer = MyBase.IndexOf(sdcColumn)

        RaiseEvent ItemUpdated(Me, New ProductDisplayColumnCollection.ProductDisplayColumnCollectionItemUpdatedEventArgs(intIndex, sdcColumn, e.PropertyName))

        ' The sender is forwarded, so handlers get the changed column without having to look it
        ' up.
        RaiseEvent CollectionItemChanged(sender, EventArgs.Empty)

    End Sub

#End Region

End Class
