''' <summary>
''' Carries the dragged object and a cancel flag; both are writable, so a handler can replace Data
''' or set Cancel for the code raising the event to read back.
''' </summary>
Public Class DragStartEventArgs : Inherits EventArgs

    Private _Data As Object
    Public Property Data() As Object
        Get
            Return _Data
        End Get
        Set(ByVal Value As Object)
            _Data = Value
        End Set
    End Property

    Private _Cancel As Boolean
    Public Property Cancel() As Boolean
        Get
            Return _Cancel
        End Get
        Set(ByVal Value As Boolean)
            _Cancel = Value
        End Set
    End Property

End Class
