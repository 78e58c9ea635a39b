''' <summary>
''' Contract for types that raise a ContainedItemChanged event carrying
''' ContainedItemChangedEventArgs.
''' </summary>
Public Interface IContainedItemChanged
    Event ContainedItemChanged(sender As Object, e As ContainedItemChangedEventArgs)
End Interface
