''' <summary>
''' The client could not open a connection to the sync server.
''' </summary>
Public Class PosSyncConnectionFailedException
    Inherits Exception

    Public Sub New()
        MyBase.New("Could not connect to the POS sync server.")
    End Sub
End Class

''' <summary>
''' The connection to the sync server dropped, or a command got no answer; the client has torn it
''' down.
''' </summary>
Public Class PosSyncDisconnectedException
    Inherits Exception

    Public Sub New()
        MyBase.New("The connection to the POS sync server was lost.")
    End Sub
End Class
