''' <summary>
''' Body of a 4xx reply; property names are the JSON keys.
''' </summary>
Friend Class CallResult
    Public Property error_code As String
    Public Property errors As List(Of String)
End Class

''' <summary>
''' Body of a 5xx reply; [error] is bracketed because Error is a reserved word.
''' </summary>
Friend Class CallError
    Public Property status As String
    Public Property [error] As String
End Class
