''' <summary>
''' Event data for the start of a drag, where both Data and Cancel are writable, so handlers can
''' supply or replace the dragged object and set Cancel for the code that raised the event to read
''' back.
''' </summary>
Public Class DragStartEventArgs
    Inherits EventArgs

    Private _Data As Object
    Private _Cancel As Boolean

    Public Property Data() As Object
        Get
            Return _Data
        End Get
        Set(ByVal value As Object)
            _Data = value
        End Set
    End Property

    Public Property Cancel() As Boolean
        Get
            Return _Cancel
        End Get
        Set(ByVal value As Boolean)
            _Cancel = value
        End Set
    End Property

End Class
