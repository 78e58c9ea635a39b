''' <summary>
''' Attribute that pairs a configuration name with two flags, AllowInsert and AllowUpdate, which
''' both default to True when the constructor omits them. All three values are set only in the
''' constructor and are exposed as read-only properties.
''' </summary>
Public Class ConfigEntryAttribute : Inherits Attribute
    Private _ConfigName As String
    Public ReadOnly Property ConfigName As String
        Get
            Return _ConfigName
        End Get
    End Property

    Private _AllowInsert As Boolean
    Public ReadOnly Property AllowInsert As Boolean
        Get
            Return _AllowInsert
        End Get
    End Property

    Private _AllowUpdate As Boolean
    Public ReadOnly Property AllowUpdate As Boolean
        Get
            Return _AllowUpdate
        End Get
    End Property

    Public Sub New(strConfigName As String, Optional blnAllowInsert As Boolean = True, Optional blnAllowUpdate As Boolean = True)
        _ConfigName = strConfigName
        _AllowInsert = blnAllowInsert
        _AllowUpdate = blnAllowUpdate
    End Sub
End Class
