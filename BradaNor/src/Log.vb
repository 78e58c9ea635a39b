' Extends the Valtatia logging base with a helper that shows Nothing strings as a visible marker.
Imports System.Security.Cryptography


Friend Class Log
    Inherits Valtatia.Logging.Log


    Public Shared Sub h(ByVal strModule As String, ByVal strText As String)
    End Sub

    Public Shared Function Null(ByVal strText As String) As String
        ' Only Nothing becomes "<NULL>"; an empty string is returned unchanged.
        Null = If(strText Is Nothing, "<NULL>", strText)
    End Function

End Class
