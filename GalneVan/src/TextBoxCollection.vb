''' <summary>
''' Keeps a list of text boxes and reports every change made through its own methods with ItemAdded
''' and ItemRemoved. Add and insert methods raise ItemAdded after the base list changes. Remove and
''' clear methods raise ItemRemoved before the change, while the item is still in the list. The
''' methods use Shadows, so calls made through a List(Of TextBox) or interface reference skip the
''' events.
''' </summary>
<Serializable()> _
Public Class TextBoxCollection
    Inherits List(Of TextBox)

#Region " Events "

    Friend Event ItemAdded(ByVal item As TextBox)
    Friend Event ItemRemoved(ByVal item As TextBox)

#End Region

#Region " Methods "

    Public Shadows Sub Add(item As TextBox)
        MyBase.Add(item)
        RaiseEvent ItemAdded(item)
    End Sub

    Public Shadows Sub AddRange(collection As IEnumerable(Of TextBox))
        MyBase.AddRange(collection)
        ' The collection is enumerated a second time, so it must yield the same items as the
        ' AddRange call did.
        For Each item As TextBox In collection
            RaiseEvent ItemAdded(item)
        Next item
    End Sub

    Public Shadows Sub Insert(index As Integer, textbox As TextBox)
        MyBase.Insert(index, textbox)
        RaiseEvent ItemAdded(textbox)
    End Sub

    Public Shadows Sub InsertRange(index As Integer, collection As IEnumerable(Of TextBox))
        MyBase.InsertRange(index, collection)
        For Each item As TextBox In collection
            RaiseEvent ItemAdded(item)
        Next item
    End Sub

    Public Shadows Sub Clear()
        ' Each item is reported first and the list is emptied afterwards, so handlers can still
        ' read the list.
        For Offset As Integer = 0 To Me.Count - 1
            RaiseEvent ItemRemoved(Me(Offset))
        Next Offset
        MyBase.Clear()
    End Sub

    Public Shadows Sub Remove(item As TextBox)
        RaiseEvent ItemRemoved(item)
        MyBase.Remove(item)
    End Sub

    Public Shadows Sub RemoveAll(match As Predicate(Of TextBox))
        ' FindAll gives a separate list of matches, so the events run before any item leaves the
        ' list.
        For Each item As TextBox In FindAll(match)
            RaiseEvent ItemRemoved(item)
        Next item
        MyBase.RemoveAll(match)
    End Sub

    Public Shadows Sub RemoveAt(index As Integer)
        RaiseEvent ItemRemoved(Me(index))
        MyBase.RemoveAt(index)
    End Sub

    Public Shadows Sub RemoveRange(index As Integer, count As Integer)
        ' For example, index 2 and count 3 report the items at 2, 3 and 4.
        For Offset As Integer = index To (index + count) - 1
            RaiseEvent ItemRemoved(Me(Offset))
        Next Offset
        MyBase.RemoveRange(index, count)
    End Sub

    Default Public Shadows Property Item(index As Integer) As TextBox
        Get
            Return MyBase.Item(index)
        End Get
        Set(value As TextBox)
            ' Replacing an item counts as removing the old one and then adding the new one.
            RaiseEvent ItemRemoved(Me(index))

            MyBase.Item(index) = value

            RaiseEvent ItemAdded(Me(index))
        End Set
    End Property

#End Region

End Class
