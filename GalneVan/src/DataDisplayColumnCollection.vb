' Holds the ordered columns of a data display and turns both list edits and edits inside a column
' into events. The overridden insert, replace, remove and clear methods attach or detach the
' collection's PropertyChanged handler on the columns they touch, so only columns in the list are
' listened to. A structural change raises its item event and then CollectionChanged. A property
' change in a held column raises ItemUpdated with its index and property name, then
' CollectionItemChanged.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Collections.ObjectModel

<ListBindable(False)>
Public Class DataDisplayColumnCollection
    Inherits Collection(Of DataDisplayColumn)

#Region "Events"

    ''' <summary>
    ''' Used for ItemAdded and ItemRemoved; for a removal, Index is the position the column had
    ''' before it left.
    ''' </summary>
    Public Class DataDisplayColumnCollectionItemEventArgs
        Inherits EventArgs

        Public ReadOnly Property Index As Integer

        Public ReadOnly Property Column As DataDisplayColumn

        Public Sub New(intIndex As Integer, sdcColumn As DataDisplayColumn)
            Index = intIndex
            Column = sdcColumn
        End Sub

    End Class

    Public Class DataDisplayColumnCollectionItemChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property Index As Integer

        Public ReadOnly Property OldColumn As DataDisplayColumn

        Public ReadOnly Property NewColumn As DataDisplayColumn

        Public Sub New(intIndex As Integer, sdcOldColumn As DataDisplayColumn, sdcNewColumn As DataDisplayColumn)
            Index = intIndex

            OldColumn = sdcOldColumn
            NewColumn = sdcNewColumn
        End Sub

    End Class

    ''' <summary>
    ''' PropertyName is the name the column passed in its PropertyChanged event.
    ''' </summary>
    Public Class DataDisplayColumnCollectionItemUpdatedEventArgs
        Inherits EventArgs

        Public ReadOnly Property Index As Integer

        Public ReadOnly Property Column As DataDisplayColumn

        Public ReadOnly Property PropertyName As String

        Public Sub New(intIndex As Integer, sdcColumn As DataDisplayColumn, strPropertyName As String)
            Index = intIndex
            Column = sdcColumn
            PropertyName = strPropertyName
        End Sub

    End Class

    Public Event ItemAdded(sender As Object, e As DataDisplayColumnCollectionItemEventArgs)
    Public Event ItemRemoved(sender As Object, e As DataDisplayColumnCollectionItemEventArgs)
    Public Event ItemChanged(sender As Object, e As DataDisplayColumnCollectionItemChangedEventArgs)
    Public Event ItemUpdated(sender As Object, e As DataDisplayColumnCollectionItemUpdatedEventArgs)

    Public Event CollectionChanged(sender As Object, e As EventArgs)
    Public Event CollectionItemChanged(sender As Object, e As EventArgs)

#End Region 'Events

#Region "Methods"

    ''' <summary>
    ''' Every handler is detached before the base clear empties the list, and only CollectionChanged
    ''' is raised, with no ItemRemoved per column.
    ''' </summary>
    Protected Overrides Sub ClearItems()
        For Each dbcColumn As DataDisplayColumn In Me
            RemoveHandler dbcColumn.PropertyChanged, AddressOf OnPropertyChanged
        Next

        MyBase.ClearItems()

        RaiseEvent CollectionChanged(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub InsertItem(index As Integer, item As DataDisplayColumn)
        ' The handler is attached before the insert, so a Nothing item throws
        ' NullReferenceException before anything is added. Adding one column twice attaches two
        ' handlers, and each of its edits then raises ItemUpdated twice.
        AddHandler item.PropertyChanged, AddressOf OnPropertyChanged

        MyBase.InsertItem(index, item)

        RaiseEvent ItemAdded(Me, New DataDisplayColumnCollectionItemEventArgs(index, item))
        RaiseEvent CollectionChanged(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub RemoveItem(index As Integer)
        ' An index at or past Count does nothing and raises no events.
        If (index < MyBase.Count) Then
            Dim dbcColumn As DataDisplayColumn = MyBase.Item(index)

            RemoveHandler dbcColumn.PropertyChanged, AddressOf OnPropertyChanged

            MyBase.RemoveItem(index)

            RaiseEvent ItemRemoved(Me, New DataDisplayColumnCollectionItemEventArgs(index, dbcColumn))
            RaiseEvent CollectionChanged(Me, EventArgs.Empty)
        End If
    End Sub

    Protected Overrides Sub SetItem(index As Integer, item As DataDisplayColumn)
        If (index < MyBase.Count) Then
            Dim dbcOldColumn As DataDisplayColumn = MyBase.Item(index)

            ' The old handler is detached before the swap and the new one attached after, so
            ' setting a column at its own index leaves exactly one handler.
            RemoveHandler dbcOldColumn.PropertyChanged, AddressOf OnPropertyChanged

            MyBase.SetItem(index, item)

            AddHandler item.PropertyChanged, AddressOf OnPropertyChanged

            RaiseEvent ItemChanged(Me, New DataDisplayColumnCollectionItemChangedEventArgs(index, dbcOldColumn, item))
            RaiseEvent CollectionChanged(Me, EventArgs.Empty)
        End If
    End Sub

    Private Sub OnPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        Dim dbcColumn As DataDisplayColumn = sender

        ' IndexOf returns the first match, so a duplicated column always reports its earlier
        ' position, or -1 if the column is not found.
        Dim intIndex As Integer = MyBase.IndexOf(dbcColumn)

        RaiseEvent ItemUpdated(Me, New DataDisplayColumnCollectionItemUpdatedEventArgs(intIndex, dbcColumn, e.PropertyName))
        ' Unlike the other events, this one is raised with the column, not the collection, as
        ' sender.
        RaiseEvent CollectionItemChanged(sender, EventArgs.Empty)
    End Sub

#End Region 'Methods

End Class
